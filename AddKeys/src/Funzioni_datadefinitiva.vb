' Works out the cutoff dates after which records may still change, and checks given dates against
' them. LaDataDef is the general cutoff: the latest of the idDataBilancio of the progetti row with
' id 10000001, the contatorepd iddate and, when Id_sedeGlobale is not 1, LaDataDefSede. The
' VAT-section, registration and processing-start helpers build on it. The Controlla and
' DataDefinitiva functions return False when a date falls on or before a cutoff. Several functions
' share rrcd23 and the globals DataDef, TblInput and DataFineReport, so each must close rrcd23
' before another opens it.
Imports ADODB
Module Funzioni_datadefinitiva

    ''' <summary>
    ''' Returns the later of the two ivasezionale date columns that C_Reg selects: "A" and "AR" read
    ''' the Acquisti pair, "C" the Corrispettivi pair, and "V", "VR" and "VD" the vendite pair. For
    ''' example, UltimaDataAcquisti 31/03 and UltimaDataAcquistir 30/06 with C_Reg "A" give 30/06.
    ''' </summary>
    Public Function F_DataIvaUltima(ByRef C_Sezionale, ByRef C_Reg) As Date
        Dim rrs As New ADODB.Recordset
        ' This default is what the function returns when either argument IsNt, no row matches,
        ' C_Reg is none of the listed codes, or a later read fails under On Error Resume Next.
        F_DataIvaUltima = LaDataDef()
        On Error Resume Next
        If IsNt(C_Sezionale) Then Exit Function
        If IsNt(C_Reg) Then Exit Function
        TblInput = " select * from ivasezionale where id = " & CLng(C_Sezionale)
        With rrs
            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If C_Reg = "A" Then
                    F_DataIvaUltima = .Fields("UltimaDataAcquisti").Value
                    If .Fields("UltimaDataAcquisti").Value < .Fields("UltimaDataAcquistir").Value Then
                        F_DataIvaUltima = .Fields("UltimaDataAcquistir").Value
                    End If
                ElseIf C_Reg = "AR" Then
                    F_DataIvaUltima = .Fields("UltimaDataAcquisti").Value
                    If .Fields("UltimaDataAcquisti").Value < .Fields("UltimaDataAcquistir").Value Then
                        F_DataIvaUltima = .Fields("UltimaDataAcquistir").Value
                    End If
                ElseIf C_Reg = "C" Then
                    ' For "C" the V column is taken only when it has a value. Otherwise the
                    ' LaDataDef default stays, and the R column can still replace it just below.
                    If Not IsNt(.Fields("UltimaDataCorrispettiviV").Value) Then
                        F_DataIvaUltima = .Fields("UltimaDataCorrispettiviV").Value
                    End If
                    If .Fields("UltimaDataCorrispettiviV").Value < .Fields("UltimaDataCorrispettiviR").Value Then
                        F_DataIvaUltima = .Fields("UltimaDataCorrispettiviR").Value
                    End If
                ElseIf C_Reg = "V" Then
                    F_DataIvaUltima = .Fields("UltimaDatavendite").Value
                    If .Fields("UltimaDatavendite").Value < .Fields("UltimaDatavenditer").Value Then
                        F_DataIvaUltima = .Fields("UltimaDatavenditer").Value
                    End If
                ElseIf C_Reg = "VR" Or C_Reg = "VD" Then
                    F_DataIvaUltima = .Fields("UltimaDatavendite").Value
                    If .Fields("UltimaDatavendite").Value < .Fields("UltimaDatavenditer").Value Then
                        F_DataIvaUltima = .Fields("UltimaDatavenditer").Value
                    End If
                End If
            End If
            .Close()
        End With

        rrs = Nothing
    End Function

    ''' <summary>
    ''' Reads only the "r" column of each pair, unlike F_DataIvaUltima. It then raises the result to
    ''' at least LaDataDef().
    ''' </summary>
    Public Function F_DataIvaDef(ByRef C_Sezionale, ByRef C_Reg) As Date
        Dim rrs As New ADODB.Recordset
        F_DataIvaDef = LaDataDef()
        On Error Resume Next
        If IsNt(C_Sezionale) Then Exit Function
        If IsNt(C_Reg) Then Exit Function
        TblInput = " select * from ivasezionale where id = " & CLng(C_Sezionale)
        With rrs
            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If C_Reg = "A" Then
                    F_DataIvaDef = .Fields("UltimaDataAcquistir").Value
                ElseIf C_Reg = "AR" Then
                    F_DataIvaDef = .Fields("UltimaDataAcquistir").Value
                ElseIf C_Reg = "C" Then
                    If Not IsNt(.Fields("UltimaDataCorrispettiviR").Value) Then
                        F_DataIvaDef = .Fields("UltimaDataCorrispettiviR").Value
                    End If
                ElseIf C_Reg = "V" Then
                    F_DataIvaDef = .Fields("UltimaDatavenditer").Value
                ElseIf C_Reg = "VR" Or C_Reg = "VD" Then
                    F_DataIvaDef = .Fields("UltimaDatavenditer").Value
                End If

            End If
            .Close()
        End With

        ' Floors the result at the general cutoff. For example, UltimaDatavenditer 31/01/2020 with
        ' LaDataDef 31/12/2020 gives 31/12/2020, and a missing row also ends on LaDataDef.
        If F_DataIvaDef < LaDataDef() Then F_DataIvaDef = LaDataDef()

        rrs = Nothing
    End Function

    ''' <summary>
    ''' Returns the Saturday on or before 1 January of Anno. When Anno IsNt it returns 1 January of
    ''' the current year, with no weekday adjustment.
    ''' </summary>
    Public Function F_FirstDateYear(ByRef Anno) As Date
        If IsNt(Anno) Then
            F_FirstDateYear = DateSerial(Year(Today), 1, 1)
        Else
            Dim PrimoAnno As Date
            Dim WeekDayStart As Integer
            Dim FirstDayYear As Date
            PrimoAnno = DateSerial(Anno, 1, 1)
            ' Counts from Sunday = 1, so Saturday = 7. For example, 1 January 2021 was a Friday,
            ' giving 6.
            WeekDayStart = DatePart(DateInterval.Weekday, PrimoAnno, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            FirstDayYear = DateSerial(Anno, 1, 1)
            If WeekDayStart <> 7 Then
                ' DateSerial rolls a day of zero or less back into December of the year before.
                ' For 2021, 1 - 6 = -5 gives 26 December 2020, a Saturday. A Sunday start (1)
                ' gives 31 December.
                FirstDayYear = DateSerial(Anno, 1, 1 - WeekDayStart)
            End If
            F_FirstDateYear = FirstDayYear
        End If

    End Function
    ''' <summary>
    ''' Returns True when any partitadoppia row of transaction N_Reg at sede C_Sede is locked. A row
    ''' is locked when Correzione has a value, or its dataTransazione or DataReport falls before
    ''' F_DataEsercizio or on or before its project's LaDataDefProgetto. For C_Sede &gt; 1 with
    ''' Id_sedeGlobale not 1, a DataReport on or before LaDataDefSede(C_Sede) also locks it. Once
    ''' set, True is never reset. No rows, or an IsNt argument, gives False.
    ''' </summary>
    Public Function F_RegDef(ByRef N_Reg, ByRef C_Sede) As Boolean
        Dim rs As New ADODB.Recordset
        Dim DAtaReg As Date
        Dim DataF As Date
        Dim DataS As Date
        F_RegDef = False
        If IsNt(N_Reg) Then Exit Function
        If IsNt(C_Sede) Then Exit Function
        On Error Resume Next
        rs.Open("Select * from partitadoppia  where numerotransazione =" & CLng(N_Reg) & " and idsede = " & CLng(C_Sede), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rs.EOF
            Dim p As Double
            p = rs.Fields("idprogettorendiconto").Value
            DataS = F_DataEsercizio()
            DataF = LaDataDefProgetto(p)
            ' Adds one day so that the strict "<" tests below also catch the cutoff day itself.
            ' For example, a project cutoff of 30/06 gives DataF 01/07, so a 30/06 transaction
            ' counts as locked.
            DataF = DateSerial(Year(DataF), Month(DataF), Day(DataF) + 1)
            DAtaReg = rs.Fields("dataTransazione").Value
            If Not IsNt(rs.Fields("Correzione").Value) Then F_RegDef = True
            If DAtaReg < DataS Then F_RegDef = True
            If DAtaReg < DataF Then F_RegDef = True
            ' DAtaReg is reused from here on for DataReport, so the sede check below looks only at
            ' DataReport.
            DAtaReg = rs.Fields("DataReport").Value
            If DAtaReg < DataS Then F_RegDef = True
            If DAtaReg < DataF Then F_RegDef = True
            'SEDI 15/01/2019
            If C_Sede > 1 And Id_sedeGlobale <> 1 Then
                Dim DataDefinitivaSede As Date
                DataDefinitivaSede = LaDataDefSede(C_Sede)
                If DAtaReg <= DataDefinitivaSede Then F_RegDef = True
            End If
            rs.MoveNext()
        End While
        rs.Close()

    End Function
    ''' <summary>
    ''' Returns the highest progrLgg of project C_Progetto dated strictly before Datainizio. It
    ''' returns 0 when either argument IsNt or no earlier row exists.
    ''' </summary>
    Public Function F_ProgrProgetto(ByRef Datainizio, ByRef C_Progetto) As Double
        Dim R1 As ADODB.Recordset
        If IsNt(C_Progetto) Then Exit Function
        If IsNt(Datainizio) Then Exit Function
        Dim TblOutput As String
        R1 = New ADODB.Recordset
        TblOutput = "Select max(progrLgg) as progrLgg from LggProgetto"
        TblOutput = TblOutput & " where dataLgg <" & StringaData(Datainizio)
        TblOutput = TblOutput & " and idprogetto = " & CLng(C_Progetto)
        R1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not R1.EOF Then
            ' MAX over an empty set still returns one row holding NULL, so EOF alone cannot show
            ' "no match". This IsNt test leaves the Double default of 0 in that case.
            If Not IsNt(R1.Fields("ProgrLgg").Value) Then
                F_ProgrProgetto = R1.Fields("ProgrLgg").Value
            End If
        End If
        R1.Close()
    End Function
    ''' <summary>
    ''' Builds the general cutoff in three steps, each of which can only move it later. For example,
    ''' idDataBilancio 31/12/2022, contatorepd iddate 31/03/2023 and a sede cutoff of 30/06/2023
    ''' give 30/06/2023. Errors are ignored throughout.
    ''' </summary>
    Public Function LaDataDef() As Date
        Dim rs As New ADODB.Recordset
        Dim NdataDefinitiva As Date
        On Error Resume Next
        rs.Open("Select * from progetti where id = 10000001", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            NdataDefinitiva = rs.Fields("idDataBilancio").Value
            If IsNt(NdataDefinitiva) Then
                ' The string fallback is converted to Date with the current culture's date rules.
                LaDataDef = "31/12/1990"
            Else
                LaDataDef = NdataDefinitiva
            End If
        Else : LaDataDef = "31/12/1990"
        End If
        rs.Close()
        ' Replace turns the Date into a string and assigns it back to Date, so each of these lines
        ' round-trips the value through the current culture's text format.
        LaDataDef = Replace(LaDataDef, ".", "/")
        rs.Open("Select * from contatorepd ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            NdataDefinitiva = rs.Fields("iddate").Value
            If Not IsNt(NdataDefinitiva) Then
                ' Only the first contatorepd row is read, and it replaces the value only when it
                ' is later.
                If NdataDefinitiva > LaDataDef Then LaDataDef = NdataDefinitiva
            End If
        End If
        rs.Close()
        LaDataDef = Replace(LaDataDef, ".", "/")
        'SEDI 15/01/2019
        If Id_sedeGlobale <> 1 Then
            Dim DataDefinitivaSede As Date
            DataDefinitivaSede = LaDataDefSede(Id_sedeGlobale)
            If DataDefinitivaSede > LaDataDef Then LaDataDef = LaDataDefSede(Id_sedeGlobale)
        End If
        LaDataDef = Replace(LaDataDef, ".", "/")
    End Function
    ''' <summary>
    ''' Returns idDataBilancio of the progetti row with id 10000001. The fallback here is
    ''' 31/12/2018, not the 31/12/1990 that LaDataDef uses.
    ''' </summary>
    Public Function F_DataBilancio() As Date
        Dim rs As New ADODB.Recordset
        Dim NdataDefinitiva As Date
        On Error Resume Next
        rs.Open("Select IdDataBilancio from progetti where id = 10000001", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            NdataDefinitiva = rs.Fields(0).Value
            If IsNt(NdataDefinitiva) Then
                F_DataBilancio = "31/12/2018"
            Else
                F_DataBilancio = NdataDefinitiva
            End If
        Else : F_DataBilancio = "31/12/2018"
        End If
        rs.Close()
        F_DataBilancio = Replace(F_DataBilancio, ".", "/")
    End Function
    Public Function F_DataEsercizio() As Date
        Dim rs As New ADODB.Recordset
        Dim NdataDefinitiva As Date
        NdataDefinitiva = F_DataBilancio()
        On Error Resume Next
        ' Only the year of the balance date is used. 31/12/2022 gives 01/01/2023, and 30/06/2022
        ' also gives 01/01/2023.
        F_DataEsercizio = DateSerial(Year(NdataDefinitiva) + 1, 1, 1)
    End Function
    ''' <summary>
    ''' Returns the latest datereport iddata for the project that is strictly before data. When
    ''' there is none, it returns the day after LaDataDefProgetto. An IsNt project or a non-date
    ''' data leaves the Date default.
    ''' </summary>
    Public Function F_DataInterimPrima(ByRef data, ByRef C_Progetto) As Date
        Dim R1 As ADODB.Recordset

        If IsNt(C_Progetto) Then Exit Function
        If Not IsDate(data) Then Exit Function
        R1 = New ADODB.Recordset
        Dim TblOutput As String
        ' This default survives only when the query finds no earlier report. An earlier report
        ' date replaces it even if that date is before the project cutoff.
        F_DataInterimPrima = DateSerial(Year(LaDataDefProgetto(C_Progetto)), Month(LaDataDefProgetto(C_Progetto)), Day(LaDataDefProgetto(C_Progetto)) + 1)
        TblOutput = "Select max(iddata) as iddata from datereport"
        TblOutput = TblOutput & " where"
        TblOutput = TblOutput & " id = " & CLng(C_Progetto)
        TblOutput = TblOutput & " and"
        TblOutput = TblOutput & " iddata <" & StringaData(data)
        R1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not R1.EOF Then
            If Not IsNt(R1.Fields("iddata").Value) Then
                F_DataInterimPrima = R1.Fields("iddata").Value
            End If
        End If
        R1.Close()
        F_DataInterimPrima = Replace(F_DataInterimPrima, ".", "/")
    End Function
    ''' <summary>
    ''' Returns iddate of the progetti row. A missing row, a non-date value or an IsNt id leaves the
    ''' Date default of 01/01/0001.
    ''' </summary>
    Public Function LaDataDefProgetto(ByRef C_Progetto) As Date
        Dim rrs As ADODB.Recordset
        If IsNt(C_Progetto) Then Exit Function
        rrs = New ADODB.Recordset
        rrs.Open("Select * from progetti where id = " & CLng(C_Progetto), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrs.EOF Then
            If IsDate(rrs.Fields("iddate").Value) Then LaDataDefProgetto = rrs.Fields("iddate").Value
        End If
        rrs.Close()
        LaDataDefProgetto = Replace(LaDataDefProgetto, ".", "/")
    End Function
    ''' <summary>
    ''' Returns False when data is closed. An IsNt data is False. A non-1 Id_sedeGlobale checks only
    ''' that sede's cutoff. A given C_Sede checks only LaDataDefSede(C_Sede). Otherwise the checks
    ''' run in order: contatorepd, the progetti row with id 10000001, C_progetto1 for data, and
    ''' C_progetto1 for data_report. The first failure gives False.
    ''' </summary>
    Public Function ControllaDate(ByRef data, ByRef data_report, ByRef C_progetto1, ByRef C_Sede) As Boolean
        ControllaDate = True
        If IsNt(data) Then
            ControllaDate = False
        Else
            'SEDI 15/01/2019
            If Id_sedeGlobale <> 1 Then
                Dim DataDefinitivaSede As Date
                DataDefinitivaSede = LaDataDefSede(Id_sedeGlobale)
                If CDate(data) <= DataDefinitivaSede Then
                    ControllaDate = False
                End If
            Else
                If Not IsNt(C_Sede) Then
                    If CDate(data) <= LaDataDefSede(C_Sede) Then
                        ControllaDate = False
                    End If
                Else
                    If DataDefinitivaLeggi(data) = False Then
                        ControllaDate = False
                    Else
                        ' These early exits keep the True set at the start, so the project checks
                        ' are skipped when data_report or C_progetto1 IsNt.
                        If IsNt(data_report) Then Exit Function
                        If IsNt(C_progetto1) Then Exit Function
                        If DataDefinitivaProgetto(data, 10000001) = False Then
                            ControllaDate = False
                        Else
                            If DataDefinitivaProgetto(data, C_progetto1) = False Then
                                ControllaDate = False
                            Else
                                If DataDefinitivaProgetto(data_report, C_progetto1) = False Then
                                    ControllaDate = False
                                Else

                                End If
                            End If
                        End If
                    End If
                End If
            End If


        End If
    End Function
    ''' <summary>
    ''' Same chain as ControllaDate but without the C_Sede branch. With Id_sedeGlobale at 1, it
    ''' always goes on to the contatorepd and project checks.
    ''' </summary>
    Public Function ControllaDateNM(ByRef data, ByRef data_report, ByRef C_progetto1) As Boolean
        ControllaDateNM = True
        If IsNt(data) Then
            ControllaDateNM = False
        Else
            'SEDI 15/01/2019
            If Id_sedeGlobale <> 1 Then
                Dim DataDefinitivaSede As Date
                DataDefinitivaSede = LaDataDefSede(Id_sedeGlobale)
                If CDate(data) <= DataDefinitivaSede Then
                    ControllaDateNM = False
                End If
            Else
                If DataDefinitivaLeggi(data) = False Then
                    ControllaDateNM = False
                Else
                    If IsNt(data_report) Then Exit Function
                    If IsNt(C_progetto1) Then Exit Function
                    If DataDefinitivaProgetto(data, 10000001) = False Then
                        ControllaDateNM = False
                    Else
                        If DataDefinitivaProgetto(data, C_progetto1) = False Then
                            ControllaDateNM = False
                        Else
                            If DataDefinitivaProgetto(data_report, C_progetto1) = False Then
                                ControllaDateNM = False
                            Else

                            End If
                        End If
                    End If
                End If

            End If

        End If
    End Function
    ''' <summary>
    ''' Sets the global DataDef to the contatorepd iddate, or to DatMinContab when there is none. It
    ''' then raises DataDef to the iddatabilancio of project Id_Progetto if that is later.
    ''' </summary>
    Public Sub DataInizioElaborazione()
        rrcd23.Open("Select * from contatorepd", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd23.EOF Then
            If Not IsNt(rrcd23.Fields("iddate").Value) Then
                DataDef = rrcd23.Fields("iddate").Value
            Else
                DataDef = DatMinContab()
            End If
        Else
            DataDef = DatMinContab()
        End If
        rrcd23.Close()
        ' Leaving here when Id_Progetto IsNt also skips the fallback and the Replace below, so
        ' DataDef keeps the value set above.
        If IsNt(Id_Progetto) Then Exit Sub
        rrcd23.Open("Select iddatabilancio from progetti where id = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd23.EOF Then
            If Not IsNt(rrcd23.Fields("iddatabilancio").Value) Then
                If CDate(rrcd23.Fields("iddatabilancio").Value) > DataDef Then DataDef = rrcd23.Fields("iddatabilancio").Value
            End If
        End If
        ' The 31/12/2000 fallback applies only when both earlier sources gave nothing usable.
        If IsNt(DataDef) Then DataDef = DateSerial(2000, 12, 31)
        rrcd23.Close()
        DataDef = Replace(DataDef, ".", "/")
    End Sub
    Public Function DataStartElaborazione() As String
        ' Returns an SQL fragment CONVERT(DATETIME, 'y-m-d', 102) with month and day unpadded, for
        ' example '2023-6-30'. It uses LaDataDef, or LaDataDefProgetto(Id_Progetto) when
        ' Id_Progetto is set.
        DataStartElaborazione = " CONVERT(DATETIME, '" & Year(LaDataDef()) & "-" & Month(LaDataDef()) & "-" & Day(LaDataDef()) & "', 102)"
        If IsNt(Id_Progetto) Then
            Exit Function
        Else
            ' This writes the module-level DataDef as a side effect, which later readers of
            ' DataDef will see.
            DataDef = Replace(LaDataDefProgetto(Id_Progetto), ".", "/")
            DataStartElaborazione = " CONVERT(DATETIME, '" & Year(DataDef) & "-" & Month(DataDef) & "-" & Day(DataDef) & "', 102)"
        End If
    End Function
    Public Function DataStartElaborazioneCambi() As String
        ' The local DataDef hides the module-level one, so unlike DataStartElaborazione this
        ' function leaves the global unchanged.
        Dim DataDef As Date
        DataDef = LaDataDef()
        DataStartElaborazioneCambi = " CONVERT(DATETIME, '" & Year(DataDef) & "-" & Month(DataDef) & "-" & Day(DataDef) & "', 102)"
    End Function
    'Controlla se la data è definitiva
    Public Function DataDefinitivaLeggi(ByRef iddate) As Boolean
        ' Returns False for a non-date, or for a date on or before the contatorepd iddate. It
        ' returns True when contatorepd has no row or its iddate is null. rrcd23 is closed on
        ' every path after it is opened.
        DataDefinitivaLeggi = False
        If Not IsDate(iddate) Then Exit Function
        rrcd23.Open("Select * from contatorepd", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd23.EOF Then GoTo ControllaAutomatico
        If IsNt(rrcd23.Fields("iddate").Value) Then GoTo ControllaAutomatico
        If CDate(iddate) <= CDate(rrcd23.Fields("iddate").Value) Then
            rrcd23.Close()
            DataDefinitivaLeggi = False
            Exit Function
        End If
ControllaAutomatico:
        rrcd23.Close()
        DataDefinitivaLeggi = True
    End Function
    'Controlla se la data del report è definitiva per quel progetto
    Public Function DataReportDefinitivaProgetto(ByRef iddate, ByRef idprogetto) As Boolean
        ' Returns True when iddate is strictly after the project's IdDate, or when the row is
        ' missing or IdDate is null. A date on or before IdDate gives False. A non-date iddate
        ' skips the query and also gives False.
        DataReportDefinitivaProgetto = True
        If IsDate(iddate) Then
            rrcd23.Open("Select IdDate from progetti where id = " & CLng(idprogetto), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd23.EOF Then GoTo ControllaAutomatico
            If IsNt(rrcd23.Fields("iddate").Value) Then GoTo ControllaAutomatico
            If CDate(iddate) > CDate(rrcd23.Fields("iddate").Value) Then GoTo ControllaAutomatico
            rrcd23.Close()
        End If
        DataReportDefinitivaProgetto = False
        Exit Function
ControllaAutomatico:
        rrcd23.Close()
        DataReportDefinitivaProgetto = True
    End Function
    ''Controlla se la data è definitiva per quel progetto
    Public Function DataDefinitivaProgetto(ByRef iddate, ByRef idprogetto) As Boolean
        ' Same logic as DataReportDefinitivaProgetto. ControllaDate calls it with id 10000001 and
        ' with the chosen project.
        DataDefinitivaProgetto = True
        If IsDate(iddate) Then
            rrcd23.Open("Select IdDate from progetti where id = " & CLng(idprogetto), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd23.EOF Then GoTo ControllaAutomatico
            If IsNt(rrcd23.Fields("iddate").Value) Then GoTo ControllaAutomatico
            If CDate(iddate) > CDate(rrcd23.Fields("iddate").Value) Then GoTo ControllaAutomatico
            rrcd23.Close()
        End If
        DataDefinitivaProgetto = False
        Exit Function
ControllaAutomatico:
        rrcd23.Close()
        DataDefinitivaProgetto = True
    End Function
    'Controlla se la data è compresa nell'arco di validità
    Public Function DataValiditaProgetto(ByRef iddate, ByRef idprogetto) As Boolean
        ' Returns True when the project row is missing or IdDate is null. It also returns True
        ' when iddate is after IdDate and strictly between IdDateStart and IdDateProroga, or equal
        ' to either bound. Otherwise it returns False.
        DataValiditaProgetto = True
        If IsDate(iddate) Then
            rrcd23.Open("Select IdDate,IdDateStart,IdDateProroga from progetti where id = " & CLng(idprogetto), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd23.EOF Then GoTo ControllaAutomatico
            If IsNt(rrcd23.Fields("iddate").Value) Then GoTo ControllaAutomatico
            If CDate(iddate) > CDate(rrcd23.Fields("iddate").Value) And CDate(iddate) > CDate(rrcd23.Fields("iddatestart").Value) And CDate(iddate) < CDate(rrcd23.Fields("IdDateProroga").Value) Then GoTo ControllaAutomatico
            ' The equality test ignores IdDate, so a date equal to IdDateStart passes even when it
            ' is on or before IdDate.
            If CDate(iddate) = CDate(rrcd23.Fields("iddatestart").Value) Or CDate(iddate) = CDate(rrcd23.Fields("IdDateProroga").Value) Then GoTo ControllaAutomatico
            ' Before returning False, this sets DataFineReport to the nearer bound. For example,
            ' with start 01/01/2023 and proroga 31/12/2024, 15/03/2025 gives False and
            ' DataFineReport 31/12/2024.
            If CDate(iddate) < CDate(rrcd23.Fields("iddatestart").Value) Then DataFineReport = rrcd23.Fields("iddatestart").Value
            If CDate(iddate) > CDate(rrcd23.Fields("IdDateProroga").Value) Then DataFineReport = rrcd23.Fields("IdDateProroga").Value
            rrcd23.Close()
        End If
        DataValiditaProgetto = False
        Exit Function
ControllaAutomatico:
        rrcd23.Close()
        DataValiditaProgetto = True
    End Function
    ''' <summary>
    ''' Counts the "Report" rows in DateReport for the project dated before the earlier of
    ''' IdDateProroga and DataFinePeriodo, plus one day. PeriodoFine is their count. PeriodoInizio
    ''' is 1 plus those before DataInizio. DataInizioPeriodo ends on the last report date, or on the
    ''' start date when there are none.
    ''' </summary>
    Public Sub Periodi_Progetto(ByRef idprogetto As Object, ByRef DataInizioPeriodo As Object, ByRef DataFinePeriodo As Object, ByRef PeriodoInizio As Object, ByRef PeriodoFine As Double)
        Dim R0 As ADODB.Recordset
        Dim R1 As ADODB.Recordset
        Dim DataInizio As Date
        Dim Prior_Month As String
        R0 = New ADODB.Recordset
        R1 = New ADODB.Recordset
        If IsNt(idprogetto) Then Exit Sub
        TblInput = "select * from Progetti where id = " & CLng(idprogetto)
        R0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not R0.EOF
            If R0.Fields("id").Value = idprogetto Then
                Exit While
            End If
            R0.MoveNext()
        End While
        ' DataInizio is iddatestart, replaced by iddate when iddate is set. Only reports before it
        ' raise PeriodoInizio.
        DataInizioPeriodo = R0.Fields("iddatestart").Value
        DataInizio = R0.Fields("iddatestart").Value
        If Not IsNt(R0.Fields("iddate").Value) Then
            DataInizioPeriodo = R0.Fields("iddate").Value
            DataInizio = R0.Fields("iddate").Value
        End If
        Prior_Month = DateSerial(Year(R0.Fields("IdDateProroga").Value), Month(R0.Fields("IdDateProroga").Value), Day(R0.Fields("IdDateProroga").Value) + 1)
        ' DataFinePeriodo is an input here, so callers must set it before the call. A value
        ' earlier than IdDateProroga narrows the range.
        If DataFinePeriodo < R0.Fields("IdDateProroga").Value Then Prior_Month = DateSerial(Year(DataFinePeriodo), Month(DataFinePeriodo), Day(DataFinePeriodo) + 1)
        TblOutput = "SELECT ID, IdData, KindOfReport"
        TblOutput = TblOutput & " FROM DateReport"
        TblOutput = TblOutput & " WHERE id = "
        TblOutput = TblOutput & CLng(idprogetto)
        TblOutput = TblOutput & " And IdData < "
        TblOutput = TblOutput & "CONVERT(DATETIME, '" & Year(Prior_Month) & "-" & Month(Prior_Month) & "-" & Day(Prior_Month) & "', 102)"
        TblOutput = TblOutput & " and KindOfReport = "
        TblOutput = TblOutput & "'Report'"
        TblOutput = TblOutput & " Order by iddata"
        R1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        PeriodoInizio = 1
        PeriodoFine = 0
        ' Example: reports on 31/03, 30/06 and 30/09, with iddate 30/06 and proroga 31/12. This
        ' gives PeriodoInizio 2, PeriodoFine 3 and DataInizioPeriodo 30/09, since the rows come in
        ' iddata order.
        While Not R1.EOF
            If R1.Fields("iddata").Value < DataInizio Then
                PeriodoInizio = PeriodoInizio + 1
            End If
            PeriodoFine = PeriodoFine + 1
            DataInizioPeriodo = R1.Fields("iddata").Value
            R1.MoveNext()
        End While
        R1.Close()
        R0.Close()
    End Sub
    ''' <summary>
    ''' Returns the earliest partitadoppia datatransazione only when it is after LaDataDef().
    ''' Otherwise it returns 31/12/1981. For example, an earliest date of 15/01/2015 with a cutoff
    ''' of 31/12/2019 gives 31/12/1981.
    ''' </summary>
    Function DatMinContab() As Date
        Dim r2 As ADODB.Recordset
        r2 = New ADODB.Recordset
        DatMinContab = DateSerial(1981, 12, 31)
        With r2
            .Open("select min(datatransazione) as iddate from partitadoppia", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("iddate").Value) Then
                    If CDate(.Fields("iddate").Value) > LaDataDef() Then DatMinContab = .Fields("iddate").Value
                End If
            End If
            .Close()
        End With
        r2 = Nothing
    End Function
    ''' <summary>
    ''' Returns the latest datatransazione on the Id_contoApertura() account, limited to dates
    ''' before DataI when DataI is given. It returns 01/01/1981 when nothing matches. The local
    ''' TblInput keeps this query out of the shared TblInput.
    ''' </summary>
    Public Function F_DataInizioContab(ByRef DataI) As Date
        Dim r2 As ADODB.Recordset
        Dim TblInput As String
        r2 = New ADODB.Recordset
        F_DataInizioContab = DateSerial(1981, 1, 1)
        With r2
            TblInput = "select max(datatransazione) as iddate from partitadoppia"
            TblInput = TblInput & " where "
            TblInput = TblInput & "  (idconto =" & Id_contoApertura() & " )"
            If Not IsNt(DataI) Then TblInput = TblInput & " and (datatransazione <" & MinoreStringaData(DataI) & " )"
            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("iddate").Value) Then
                    F_DataInizioContab = .Fields("iddate").Value
                End If
            End If
            .Close()
        End With
        r2 = Nothing

    End Function
    'Controlla se la data è definitiva (per la gestione dei cespiti)
    Public Function DataDefinitivaLeggiNC(ByRef iddate) As Boolean
        ' Same test as DataDefinitivaLeggi, but every error is ignored. A non-date iddate returns
        ' the Boolean default, False.
        If Not IsDate(iddate) Then Exit Function

        On Error Resume Next
        rrcd23.Open("Select * from contatorepd", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd23.EOF Then GoTo ControllaAutomatico
        If IsNt(rrcd23.Fields("iddate").Value) Then GoTo ControllaAutomatico
        If CDate(iddate) <= CDate(rrcd23.Fields("iddate").Value) Then
            On Error Resume Next
            rrcd23.Close()
            DataDefinitivaLeggiNC = False
            Exit Function
        End If
ControllaAutomatico:
        On Error Resume Next
        rrcd23.Close()
        DataDefinitivaLeggiNC = True
    End Function

End Module
