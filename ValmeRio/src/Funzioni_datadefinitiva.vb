' Works out the "definitive" cut-off dates that decide whether an accounting, VAT or report date
' is still open to change. It reads them from progetti, ivasezionale, contatorepd, elencosedi,
' BilancioDataInChiusura and DateReport, and combines them with the module dates below and the
' flag AB_DataBilancio. LaDataDef takes the latest of several lock dates, and many other functions
' start from it or compare against it. ControllaDate and ControllaDateNM chain DataDefinitivaLeggi
' and DataDefinitivaProgetto into one open/closed verdict. Several functions reuse the shared
' recordset rrcd23 and the connection cn, so each one closes rrcd23 before it returns. Some
' functions also write rows as a side effect: F_DataChiusuraEsercizio,
' F_DataChiusuraEsercizioProgetto, LeggiDataNotaDebito and UserPdMemory.
Imports ADODB

Module Funzioni_datadefinitiva
    Public Id_DataEsercizio As Date
    ''' <summary>
    ''' Balance date used as the lock bound whenever AB_DataBilancio is True, in LaDataDef, F_RegDef
    ''' and DataDefinitivaLeggi.
    ''' </summary>
    Public Id_DataBilancio As Date
    ''' <summary>
    ''' Closing date used in place of Id_DataBilancio whenever AB_DataBilancio is False.
    ''' </summary>
    Public Id_DataChiusuraEsercizio As Date

    ''' <summary>
    ''' Returns the latest registered date of one VAT register in the given ivasezionale row, taking
    ''' the later of the ordinary column and its "r" column. C_Reg picks the columns: "A" and "AR"
    ''' use the purchase columns, "C" uses the corrispettivi columns, and "V", "VR" and "VD" use the
    ''' sales columns.
    ''' </summary>
    Function F_DataIvaUltima(ByRef C_Sezionale As Object, ByRef C_Reg As Object) As Date
        Dim Rs As ADODB.Recordset
        Dim UltimaDataIva As Date
        ' Start value for register codes with no branch below and for a missing section row. Once
        ' a code matches, the column value replaces it even when that value is earlier.
        UltimaDataIva = LaDataDef()
        On Error Resume Next
        If IsNothing.isNt(C_Sezionale) Then Exit Function
        If IsNothing.isNt(C_Reg) Then Exit Function
        Rs = New ADODB.Recordset
        TblInput = " select * from ivasezionale where id = " & C_Sezionale
        Call Rs.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then

            ' Example: UltimaDataAcquisti 31/03 and UltimaDataAcquistir 30/04 give 30/04.
            If C_Reg = "A" Then
                UltimaDataIva = Rs("UltimaDataAcquisti").Value
                If Rs("UltimaDataAcquisti").Value < Rs("UltimaDataAcquistir").Value Then
                    UltimaDataIva = Rs("UltimaDataAcquistir").Value
                End If
            Else
                If C_Reg = "AR" Then
                    UltimaDataIva = Rs("UltimaDataAcquisti").Value
                    If Rs("UltimaDataAcquisti").Value < Rs("UltimaDataAcquistir").Value Then
                        UltimaDataIva = Rs("UltimaDataAcquistir").Value
                    End If
                Else
                    If C_Reg = "C" Then
                        ' Only for corrispettivi is an empty V column skipped, keeping the
                        ' LaDataDef start. The comparison with the R column still runs.
                        If Not IsNothing.isNt(Rs("UltimaDataCorrispettiviV").Value) Then
                            UltimaDataIva = Rs("UltimaDataCorrispettiviV").Value
                        End If
                        If Rs("UltimaDataCorrispettiviV").Value < Rs("UltimaDataCorrispettiviR").Value Then
                            UltimaDataIva = Rs("UltimaDataCorrispettiviR").Value
                        End If
                    Else
                        If C_Reg = "V" Then
                            UltimaDataIva = Rs("UltimaDatavendite").Value
                            If Rs("UltimaDatavendite").Value < Rs("UltimaDatavenditer").Value Then
                                UltimaDataIva = Rs("UltimaDatavenditer").Value
                            End If
                        Else
                            If C_Reg = "VR" Or C_Reg = "VD" Then
                                UltimaDataIva = Rs("UltimaDatavendite").Value
                                If Rs("UltimaDatavendite").Value < Rs("UltimaDatavenditer").Value Then
                                    UltimaDataIva = Rs("UltimaDatavenditer").Value
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        End If
        Rs.Close()
        Rs = Nothing
        F_DataIvaUltima = UltimaDataIva

    End Function

    ''' <summary>
    ''' Same lookup as F_DataIvaUltima, but it reads only the "r" column of the register and never
    ''' returns a date earlier than LaDataDef.
    ''' </summary>
    Function F_DataIvaDef(ByRef C_Sezionale As Object, ByRef C_Reg As Object) As Date
        Dim Rs As ADODB.Recordset
        Dim UltimaDataIvaR As Date
        UltimaDataIvaR = LaDataDef()
        On Error Resume Next
        If IsNothing.isNt(C_Sezionale) Then Exit Function
        If IsNothing.isNt(C_Reg) Then Exit Function
        Rs = New ADODB.Recordset
        TblInput = " select * from ivasezionale where id = " & C_Sezionale
        Call Rs.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then

            If C_Reg = "A" Then
                UltimaDataIvaR = Rs("UltimaDataAcquistir").Value
            Else
                If C_Reg = "AR" Then
                    UltimaDataIvaR = Rs("UltimaDataAcquistir").Value
                Else
                    If C_Reg = "C" Then
                        If Not IsNothing.isNt(Rs("UltimaDataCorrispettiviR").Value) Then
                            UltimaDataIvaR = Rs("UltimaDataCorrispettiviR").Value
                        End If
                    Else
                        If C_Reg = "V" Then
                            UltimaDataIvaR = Rs("UltimaDatavenditer").Value
                        Else
                            If C_Reg = "VR" Or C_Reg = "VD" Then
                                UltimaDataIvaR = Rs("UltimaDatavenditer").Value
                            End If
                        End If
                    End If
                End If
            End If

        End If
        Rs.Close()
        Rs = Nothing
        ' Raises the result to the global lock date. Example: an "r" date of 31/01 against a
        ' LaDataDef of 31/03 returns 31/03.
        If UltimaDataIvaR < LaDataDef() Then
            UltimaDataIvaR = LaDataDef()
        End If
        F_DataIvaDef = UltimaDataIvaR

    End Function

    ''' <summary>
    ''' Returns the Saturday on or before 1 January of Anno. An empty Anno gives plain 1 January of
    ''' the current year, with no Saturday adjustment.
    ''' </summary>
    Function F_FirstDateYear(ByRef Anno As Object) As Date
        Dim dat As Date
        Dim kWeek As Integer
        If IsNothing.isNt(Anno) Then
            F_FirstDateYear = DateSerial(Year(Today), 1, 1)
            Exit Function
        End If
        dat = DateSerial(Anno, 1, 1)
        ' With vbSunday as first day, kWeek runs from 1 (Sunday) to 7 (Saturday). Stepping back
        ' kWeek days from 1 January always lands on a Saturday. Example: 1/1/2025 is a Wednesday,
        ' so kWeek is 4 and DateSerial(2025, 1, -3) gives 28/12/2024.
        kWeek = DatePart("w", dat, vbSunday, FirstWeekOfYear.Jan1)
        F_FirstDateYear = DateSerial(Anno, 1, 1)
        If kWeek <> vbSaturday Then F_FirstDateYear = DateSerial(Anno, 1, 1 - kWeek)

    End Function
    ''' <summary>
    ''' True when any row of transaction N_Reg at sede C_Sede falls in a locked period. Both its
    ''' transaction date and its report date are tested against the fiscal-year start, the day after
    ''' the project lock date and, for branch sedi, the sede lock date. It returns False when there
    ''' are no rows or when an argument is empty.
    ''' </summary>
    Function F_RegDef(ByRef N_Reg As Object, ByRef C_Sede As Object) As Boolean
        Dim RR As ADODB.Recordset
        Dim Dd As Date
        Dim Dr As Date
        Dim Db As Date
        Dim ddf As Date
        Dim IdProgettoReport As Double
        F_RegDef = False
        If IsNothing.isNt(N_Reg) Then Exit Function
        If IsNothing.isNt(C_Sede) Then Exit Function
        RR = New ADODB.Recordset
        On Error Resume Next
        Call RR.Open("Select * from partitadoppia  where numerotransazione =" & N_Reg & " and idsede = " & C_Sede, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While Not RR.EOF

            IdProgettoReport = RR.Fields("idprogettorendiconto").Value
            Dd = F_DataEsercizio()
            ' Dr becomes the first open day of the row's project. Example: a project lock of 30/06
            ' gives Dr = 01/07, so a transaction dated 30/06 counts as locked.
            Dr = LaDataDefProgetto(IdProgettoReport)
            'DR= Report Def
            Dr = DateSerial(Year(Dr), Month(Dr), Day(Dr) + 1)
            Db = RR.Fields("dataTransazione").Value
            ' With AB_DataBilancio True the bound is the balance date itself. Otherwise it is the
            ' day after the closing date, so a transaction on the closing date counts as locked.
            ddf = Id_DataBilancio
            If AB_DataBilancio = False Then
                ddf = Id_DataChiusuraEsercizio
                ddf = DateSerial(Year(ddf), Month(ddf), Day(ddf) + 1)
            End If

            ' Any non-empty Correzione marks the transaction as locked, whatever its dates.
            If Not IsNothing.isNt(RR.Fields("Correzione").Value) Then
                F_RegDef = True
            End If
            If Db < Dd Then
                F_RegDef = True
            End If
            If Db < Dr Then
                F_RegDef = True
            End If
            If Db < ddf Then
                F_RegDef = True
            End If
            ' From here Db holds the report date. It is tested only against the fiscal-year start,
            ' the project bound and the sede bound, not against ddf.
            Db = RR.Fields("DataReport").Value
            If Db < Dd Then
                F_RegDef = True
            End If
            If Db < Dr Then
                F_RegDef = True
            End If
            ' Sede check applies only when the row's sede is above 1 and this instance is not
            ' running as sede 1. The comparison uses <=, so the sede lock date itself is locked.
            If C_Sede > 1 And Id_SedeGlobale <> 1 Then
                Dim Dc As Date
                Dc = LaDataDefSede(C_Sede)
                If Db <= Dc Then F_RegDef = True

            End If
            RR.MoveNext()
        Loop
        RR.Close()
    End Function

    ''' <summary>
    ''' Returns the highest progrLgg of project C_Progetto among LggProgetto rows dated strictly
    ''' before Datainizio. It returns 0 when either argument is empty or no row qualifies.
    ''' </summary>
    Function F_ProgrProgetto(ByRef Datainizio As Object, ByRef C_Progetto As Object) As Double
        Dim RS As ADODB.Recordset
        Dim Sql As String
        F_ProgrProgetto = 0
        If IsNothing.isNt(C_Progetto) Then Exit Function
        If IsNothing.isNt(Datainizio) Then Exit Function
        RS = New ADODB.Recordset
        Sql = "Select max(progrLgg) as progrLgg from LggProgetto"
        Sql = Sql & " where dataLgg <" & StringaData(Datainizio)
        Sql = Sql & " and idprogetto = " & C_Progetto
        Call RS.Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not RS.EOF Then
            If Not IsNothing.isNt(RS("ProgrLgg").Value) Then
                F_ProgrProgetto = RS("ProgrLgg").Value
            End If
        End If
        RS.Close()
    End Function

    ''' <summary>
    ''' Global lock date, taken as the latest of several values. These are the progetti row 10000001
    ''' balance date (31/12/1990 when missing) and its DateReportLocked, contatorepd.iddate, the
    ''' balance or closing date chosen by AB_DataBilancio, and the sede lock date when
    ''' Id_SedeGlobale is not 1.
    ''' </summary>
    Function LaDataDef() As Date
        Dim rs As ADODB.Recordset
        Dim Dr As Date
        Dim db As Date
        rs = New ADODB.Recordset
        On Error Resume Next

        ' Each step below only raises LaDataDef, never lowers it, so the order of the sources does
        ' not change the result.
        rs.Open("Select * from progetti where id = 10000001", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            Dr = rs("idDataBilancio").Value
            If IsNothing.isNt(Dr) Then
                LaDataDef = DateValue("31/12/1990")
            Else
                LaDataDef = Dr
            End If
            ' When DateReportLocked is null, Dr still holds idDataBilancio, so the comparison that
            ' follows leaves the result unchanged.
            If Not IsDBNull(rs("DateReportLocked").Value) Then
                Dr = rs("DateReportLocked").Value
            End If
            If LaDataDef < Dr Then
                LaDataDef = Dr
            End If
        Else
            LaDataDef = DateValue("31/12/1990")
        End If

        rs.Close()
        ' Turns the date into text with dots replaced by slashes and parses it back into a Date.
        LaDataDef = Replace(LaDataDef, ".", "/")

        ' Only the first contatorepd row is read.
        rs.Open("Select * from contatorepd ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            Dr = rs("iddate").Value
            If Not IsNothing.isNt(Dr) Then

                If Dr > LaDataDef Then
                    LaDataDef = Dr
                End If
            End If
        End If
        rs.Close()
        LaDataDef = Replace(LaDataDef, ".", "/")
        ' Mirrors DataDefinitivaLeggi: the balance date when AB_DataBilancio is True, otherwise
        ' the closing date.
        db = Id_DataBilancio
        If AB_DataBilancio = False Then
            db = Id_DataChiusuraEsercizio
        End If
        If Not IsNothing.isNt(db) Then
            If db > LaDataDef Then
                LaDataDef = db
            End If
        End If
        ' The sede lock date only counts when this instance runs for a sede other than 1.
        If Id_SedeGlobale <> 1 Then
            Dim Dr1 As Date
            Dr1 = LaDataDefSede(Id_SedeGlobale)
            If Dr1 > LaDataDef Then
                LaDataDef = LaDataDefSede(Id_SedeGlobale)

            End If
        End If
        LaDataDef = Replace(LaDataDef, ".", "/")
    End Function

    ''' <summary>
    ''' Balance date stored on progetti row 10000001. It falls back to 31/12/2018 when the row is
    ''' missing or the value is empty.
    ''' </summary>
    Public Function F_DataBilancio() As Date
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        On Error Resume Next


        rs.Open("Select IdDataBilancio from progetti where id = 10000001", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            Dim Ddb As Date
            Ddb = rs.Fields(0).Value
            If IsNothing.isNt(Ddb) Then
                F_DataBilancio = DateValue("31/12/2018")
            Else
                F_DataBilancio = Ddb
            End If
        Else
            F_DataBilancio = DateValue("31/12/2018")
        End If
        rs.Close()
        F_DataBilancio = Replace(F_DataBilancio, ".", "/")

    End Function

    Public Function F_DataEsercizio() As Date
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        On Error Resume Next
        ' First day of the year after the balance date. Example: a balance date of 31/12/2023
        ' gives 01/01/2024.
        F_DataEsercizio = DateSerial(Year(F_DataBilancio) + 1, 1, 1)

    End Function

    ''' <summary>
    ''' Reads DataFine from row 1 of BilancioDataInChiusura. When that row is missing, it first
    ''' inserts one seeded with Id_DataBilancio, so the first call writes to the table.
    ''' </summary>
    Public Function F_DataChiusuraEsercizio() As Date
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        On Error Resume Next
        sql = " SELECT DataFine From BilancioDataInChiusura Where Id = 1 "
        If OpenRSet(rs, sql, cn, True) = True Then
            If rs.EOF Then
                ' The new row is read back immediately after Update, so on a new row the result
                ' equals Id_DataBilancio.
                rs.AddNew()
                rs.Fields("id").Value = 1
                rs.Fields("DataFine").Value = Id_DataBilancio
                rs.Update()
            End If
            F_DataChiusuraEsercizio = rs.Fields("DataFine").Value
            rs.Close()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Project closing date. When IdDataChiusuraBil is null, it writes F_DataBilancio into the
    ''' project row before returning it. Every validation that calls this function can therefore
    ''' fill that column as a side effect.
    ''' </summary>
    Public Function F_DataChiusuraEsercizioProgetto(ByVal C_progetto As Double) As Date
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        On Error Resume Next
        sql = " SELECT IdDataChiusuraBil From Progetti Where Id =   " & C_progetto
        If OpenRSet(rs, sql, cn, True) = True Then
            If IsDBNull(rs.Fields("IdDataChiusuraBil").Value) Then
                rs.Fields("IdDataChiusuraBil").Value = F_DataBilancio()
                rs.Update()
            End If
            F_DataChiusuraEsercizioProgetto = rs.Fields("IdDataChiusuraBil").Value
            rs.Close()
        End If
        rs = Nothing
    End Function

    ''' <summary>
    ''' Returns the latest DateReport date of the project strictly before data. Example: report
    ''' dates 31/03 and 30/06 with data 15/05 give 31/03. When no earlier report exists, it falls
    ''' back to the day after the project lock date.
    ''' </summary>
    Function F_DataInterimPrima(ByRef data As Object, ByRef C_Progetto As Object) As Date
        Dim rs As ADODB.Recordset
        Dim sql As String
        If IsNothing.isNt(C_Progetto) Then Exit Function
        If IsDate(data) = False Then Exit Function
        rs = New ADODB.Recordset
        ' The default is set before the query, so the result stays the day after the lock date
        ' when max() returns null.
        F_DataInterimPrima = DateSerial(Year(LaDataDefProgetto(C_Progetto)), Month(LaDataDefProgetto(C_Progetto)), Day(LaDataDefProgetto(C_Progetto)) + 1)
        sql = "Select max(iddata) as iddata from datereport"
        sql = sql & " where"
        sql = sql & " id = " & C_Progetto
        sql = sql & " and"
        sql = sql & " iddata <" & StringaData(data)
        Call rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNothing.isNt(rs("iddata").Value) Then
                F_DataInterimPrima = rs("iddata").Value
            End If
        End If
        rs.Close()
        F_DataInterimPrima = Replace(F_DataInterimPrima, ".", "/")

    End Function

    ''' <summary>
    ''' Lock date (iddate) of one project. When the row is missing or iddate is not a date, the
    ''' result stays the Date default.
    ''' </summary>
    Function LaDataDefProgetto(ByRef C_Progetto As Double) As Date
        Dim rs As ADODB.Recordset
        If IsNothing.isNt(C_Progetto) Then Exit Function
        rs = New ADODB.Recordset
        rs.Open("Select * from progetti where id = " & C_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If IsDate(rs("iddate").Value) Then
                LaDataDefProgetto = rs("iddate").Value
            End If
        End If
        rs.Close()
        LaDataDefProgetto = Replace(LaDataDefProgetto, ".", "/")

    End Function

    ''' <summary>
    ''' True when data may still be posted. A branch instance (Id_SedeGlobale not 1) checks only its
    ''' own sede lock. A sede with no project checks only that sede lock. Otherwise data must pass
    ''' the global lock, the project 10000001 lock, the given project's lock and closing date, and
    ''' data_report must pass the project lock.
    ''' </summary>
    Public Function ControllaDate(ByRef data As Date, ByRef data_report As Date, ByRef C_progetto1 As Double, Optional ByRef C_Sede As Double = 0) As Boolean

        ControllaDate = True
        If IsNothing.isNt(data) Then ControllaDate = False : Exit Function
        ' Branch instances stop here. The date must be strictly after the sede lock date, and
        ' every other test is skipped.
        If Id_SedeGlobale <> 1 Then

            If data <= LaDataDefSede(Id_SedeGlobale) Then
                ControllaDate = False
                Exit Function
            End If

            Exit Function
        End If
        ' Sede-only check used when a sede is given without a project. Like the branch check, it
        ' uses <=, so the sede lock date itself is rejected.
        If Not IsNothing.isNt(C_Sede) And IsNothing.isNt(C_progetto1) Then
            If data <= LaDataDefSede(C_Sede) Then
                ControllaDate = False
                Exit Function
            End If

            Exit Function
        End If
        ' Global lock comes first, so a date on or before the balance or closing date is rejected
        ' before any project is read.
        If Not DataDefinitivaLeggi(data) Then
            ControllaDate = False
            Exit Function
        End If
        ' Without a report date or a project, only the global lock applies and the result stays
        ' True.
        If IsNothing.isNt(data_report) Then Exit Function
        If IsNothing.isNt(C_progetto1) Then Exit Function
        If Not DataDefinitivaProgetto(data, 10000001) Then
            ControllaDate = False
            Exit Function
        End If

        If Not DataDefinitivaProgetto(data, C_progetto1) Then
            ControllaDate = False
            Exit Function
        End If

        ' Unlike the other checks, this one sets False without exiting. The report-date check
        ' still runs, but it can only confirm False.
        If AB_DataBilancio = False Then
            Dim DataE As Date
            DataE = F_DataChiusuraEsercizioProgetto(C_progetto1)
            DataE = DateSerial(Year(DataE), Month(DataE), Day(DataE) + 1)
            If data < DataE Then
                ControllaDate = False
            End If
        End If
        ' The posting date and the report date must both be after the project lock.
        If DataDefinitivaProgetto(data_report, C_progetto1) Then

        Else
            ControllaDate = False
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Same sequence as ControllaDate for Object arguments, without the sede-only branch. CDate
    ''' converts data for the date comparisons.
    ''' </summary>
    Public Function ControllaDateNM(ByRef data As Object, ByRef data_report As Object, ByRef C_progetto1 As Object) As Boolean
        ControllaDateNM = True
        If IsNothing.isNt(data) Then ControllaDateNM = False : Exit Function
        If Id_SedeGlobale <> 1 Then

            If CDate(data) <= LaDataDefSede(Id_SedeGlobale) Then
                ControllaDateNM = False
                Exit Function
            End If
            Exit Function
        End If
        If DataDefinitivaLeggi(data) = False Then
            ControllaDateNM = False
            Exit Function
        End If
        If IsNothing.isNt(data_report) Then Exit Function
        If IsNothing.isNt(C_progetto1) Then Exit Function
        If DataDefinitivaProgetto(data, 10000001) = False Then
            ControllaDateNM = False
            Exit Function
        End If

        If DataDefinitivaProgetto(data, C_progetto1) = False Then
            ControllaDateNM = False
            Exit Function
        End If

        If AB_DataBilancio = False Then
            Dim DataE As Date
            DataE = F_DataChiusuraEsercizioProgetto(C_progetto1)
            DataE = DateSerial(Year(DataE), Month(DataE), Day(DataE) + 1)
            If CDate(data) < DataE Then
                ControllaDateNM = False
            End If
        End If
        If DataDefinitivaProgetto(data_report, C_progetto1) = False Then
            ControllaDateNM = False
            Exit Function
        Else

        End If
    End Function

    ''' <summary>
    ''' Sets the shared DataDef to the first date processing may start from. It takes
    ''' contatorepd.iddate, or DatMinContab when that value is empty, and then raises it to the
    ''' current project's balance date if that is later.
    ''' </summary>
    Public Sub DataInizioElaborazione()
        rrcd23.Open("Select * from contatorepd", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd23.EOF Then
            If Not IsNothing.isNt(rrcd23.Fields("iddate").Value) Then
                DataDef = rrcd23.Fields("iddate").Value
            Else
                DataDef = DatMinContab()
            End If
        Else
            DataDef = DatMinContab()
        End If
        rrcd23.Close()
        ' Without a current project, DataDef keeps the contatorepd or DatMinContab value. The
        ' 31/12/2000 fallback and the text round-trip below are then skipped.
        If IsNothing.isNt(Id_Progetto) Then Exit Sub
        rrcd23.Open("Select iddatabilancio from progetti where id = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd23.EOF Then
            If Not IsNothing.isNt(rrcd23.Fields("iddatabilancio").Value) Then
                If CDate(rrcd23.Fields("iddatabilancio").Value) > DataDef Then
                    DataDef = rrcd23.Fields("iddatabilancio").Value
                End If
            End If
        End If
        ' The last resort, used when neither table gave a date.
        If IsNothing.isNt(DataDef) Then
            DataDef = DateSerial(2000, 12, 31)
        End If
        rrcd23.Close()
        DataDef = Replace(DataDef, ".", "/")
    End Sub
    ''' <summary>
    ''' Returns a SQL CONVERT expression for the start date, using LaDataDef or, when a project is
    ''' set, the project lock date. Months and days are not zero-padded. Example: 5/1/2024 gives "
    ''' CONVERT(DATETIME, '2024-1-5', 102)".
    ''' </summary>
    Public Function DataStartElaborazione() As String

        DataStartElaborazione = " CONVERT(DATETIME, '" & Year(LaDataDef()) & "-" & Month(LaDataDef()) & "-" & Day(LaDataDef()) & "', 102)"
        If IsNothing.isNt(Id_Progetto) Then Exit Function
        ' This branch also overwrites the shared DataDef with the project lock date.
        DataDef = LaDataDefProgetto(Id_Progetto)
        DataDef = Replace(DataDef, ".", "/")
        DataStartElaborazione = " CONVERT(DATETIME, '" & Year(DataDef) & "-" & Month(DataDef) & "-" & Day(DataDef) & "', 102)"

    End Function
    ''' <summary>
    ''' Same SQL expression as DataStartElaborazione, but always built from the global LaDataDef,
    ''' with a single call.
    ''' </summary>
    Public Function DataStartElaborazioneCambi() As String
        Dim data1 As Date
        data1 = LaDataDef()
        DataStartElaborazioneCambi = " CONVERT(DATETIME, '" & Year(data1) & "-" & Month(data1) & "-" & Day(data1) & "', 102)"

    End Function

    ''' <summary>
    ''' True only when iddate is strictly after the balance date (AB_DataBilancio True) or the
    ''' closing date. Example: with 31/12/2023, a date of 31/12/2023 returns False and 01/01/2024
    ''' returns True.
    ''' </summary>
    Public Function DataDefinitivaLeggi(ByRef iddate As Object) As Boolean

        Dim d_d As Date
        d_d = Id_DataBilancio
        If AB_DataBilancio = False Then
            d_d = Id_DataChiusuraEsercizio
        End If
        If CDate(iddate) > d_d Then
        Else
            DataDefinitivaLeggi = False
            Exit Function
        End If
        DataDefinitivaLeggi = True

    End Function
    ''' <summary>
    ''' False for a non-date, or for a date on or before the project lock date. True when the
    ''' project row is missing, its lock date is empty, or iddate is later than the lock date.
    ''' </summary>
    Public Function DataReportDefinitivaProgetto(ByRef iddate As Object, ByRef idprogetto As Object) As Boolean
        Dim dataP As Date
        DataReportDefinitivaProgetto = True
        If IsDate(iddate) = False Then GoTo 20
        rrcd23.Open("Select IdDate from progetti where id = " & idprogetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd23.EOF Then GoTo 10
        If IsNothing.isNt(rrcd23.Fields("iddate").Value) Then GoTo 10
        dataP = rrcd23.Fields("iddate").Value
        If CDate(iddate) > dataP Then GoTo 10
        ' Closed here and not at label 20, because the non-date path jumps to 20 without opening
        ' rrcd23.
        rrcd23.Close()
20:     DataReportDefinitivaProgetto = False
        Exit Function
10:     rrcd23.Close()
        DataReportDefinitivaProgetto = True

    End Function

    ''' <summary>
    ''' Same lock test as DataReportDefinitivaProgetto. In addition, when AB_DataBilancio is False
    ''' the date must fall on or after the day after the project closing date.
    ''' </summary>
    Public Function DataDefinitivaProgetto(ByRef iddate As Object, ByRef idprogetto As Object) As Boolean
        Dim dataP As Date
        DataDefinitivaProgetto = True
        If IsDate(iddate) = False Then GoTo 20
        rrcd23.Open("Select IdDate from progetti where id = " & idprogetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd23.EOF Then GoTo 10
        If IsNothing.isNt(rrcd23.Fields("iddate").Value) Then GoTo 10
        dataP = rrcd23.Fields("iddate").Value
        If CDate(iddate) > dataP Then GoTo 10
        rrcd23.Close()
20:     DataDefinitivaProgetto = False
        Exit Function
10:     rrcd23.Close()
        ' This runs only after rrcd23 is closed, because F_DataChiusuraEsercizioProgetto uses its
        ' own recordset. Example: a closing date of 31/12/2023 rejects any date before 01/01/2024.
        If AB_DataBilancio = False Then
            Dim DataE As Date
            DataE = F_DataChiusuraEsercizioProgetto(idprogetto)
            DataE = DateSerial(Year(DataE), Month(DataE), Day(DataE) + 1)
            If CDate(iddate) < DataE Then
                DataDefinitivaProgetto = False
                Exit Function
            End If
        End If
        DataDefinitivaProgetto = True
    End Function

    ''' <summary>
    ''' DateReportLocked of the project, or the Date default when the row is missing or the value is
    ''' empty. rrcd23 is closed on every exit path.
    ''' </summary>
    Public Function F_dataReportLocked(ByRef idprogetto As Object) As Date
        rrcd23.Open("Select * from progetti where id = " & idprogetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd23.EOF Then
            rrcd23.Close()
            Exit Function
        End If
        If IsNothing.isNt(rrcd23.Fields("DateReportLocked").Value) Then
            rrcd23.Close()
            Exit Function
        End If
        F_dataReportLocked = rrcd23.Fields("DateReportLocked").Value
        rrcd23.Close()
    End Function

    ''' <summary>
    ''' Checks whether iddate lies within the project's validity window. Project 10000001 and
    ''' non-date input always return True.
    ''' </summary>
    Public Function DataValiditaProgetto(ByRef iddate As Object, ByRef idprogetto As Object) As Boolean
        On Error Resume Next
        DataValiditaProgetto = True
        If idprogetto = 10000001 Then Exit Function
        ' Label 50 leaves the result True, so a non-date counts as valid.
        If IsDate(iddate) = False Then GoTo 50
        rrcd23.Open("Select IdDate,IdDateStart,IdDateProroga from progetti where id = " & idprogetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd23.EOF Then GoTo 10
        If IsNothing.isNt(rrcd23.Fields("iddate").Value) Then GoTo 10
        ' Valid when strictly after the lock date and the start date and before IdDateProroga, or
        ' exactly on the start or extension date. Example: start 01/01/2024, extension 31/12/2024
        ' and lock 30/06/2024 reject 15/03/2024, which is not after the lock.
        If iddate > rrcd23.Fields("iddate").Value And iddate > rrcd23.Fields("iddatestart").Value And iddate < rrcd23.Fields("IdDateProroga").Value Then GoTo 10
        If iddate = rrcd23.Fields("iddatestart").Value Or iddate = rrcd23.Fields("IdDateProroga").Value Then GoTo 10
        ' Outside the window, the shared DataFineReport is set to the bound that was crossed. A
        ' date rejected only by the lock date leaves DataFineReport unchanged.
        If iddate < rrcd23.Fields("iddatestart").Value Then
            DataFineReport = rrcd23.Fields("iddatestart").Value
        End If
        If iddate > rrcd23.Fields("IdDateProroga").Value Then
            DataFineReport = rrcd23.Fields("IdDateProroga").Value
        End If
        rrcd23.Close()
        DataValiditaProgetto = False
        Exit Function
10:     rrcd23.Close()
        DataValiditaProgetto = True
        Exit Function
50:

    End Function
    ''' <summary>
    ''' Fills its ByRef arguments with the project's reporting periods. It counts DateReport rows of
    ''' kind 'Report' that fall before the end bound. PeriodoFine is their total, PeriodoInizio is 1
    ''' plus those before the start date, and DataInizioPeriodo ends as the last report date.
    ''' </summary>
    Public Sub Periodi_Progetto(ByRef idprogetto As Object, ByRef DataInizioPeriodo As Object, ByRef DataFinePeriodo As Object, ByRef PeriodoInizio As Object, ByRef PeriodoFine As Double)
        Dim DInizia As Date
        Dim rs As ADODB.Recordset
        Dim rs1 As ADODB.Recordset
        Dim DF As String
        ' Date Report
        rs = New ADODB.Recordset
        rs1 = New ADODB.Recordset
        If IsNothing.isNt(idprogetto) Then Exit Sub
        TblInput = "select * from Progetti where id = " & idprogetto
        Call rs.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            If rs.Fields("id").Value = idprogetto Then Exit Do
            rs.MoveNext()
        Loop
        ' The start is the lock date (iddate) when set, otherwise IdDateStart. With no report
        ' rows, DataInizioPeriodo keeps this value.
        DataInizioPeriodo = rs("IdDateStart").Value
        DInizia = rs("IdDateStart").Value
        If Not IsNothing.isNt(rs("iddate").Value) Then
            DataInizioPeriodo = rs("iddate").Value
            DInizia = rs("iddate").Value
        End If
        ' The end bound is the day after the extension date, or the day after DataFinePeriodo when
        ' that is earlier. The query uses < DF, so reports on the bound date are included.
        DF = DateSerial(Year(rs("IdDateProroga").Value), Month(rs("IdDateProroga").Value), Day(rs("IdDateProroga").Value) + 1)
        If DataFinePeriodo < rs("IdDateProroga").Value Then
            DF = DateSerial(Year(DataFinePeriodo), Month(DataFinePeriodo), Day(DataFinePeriodo) + 1)
        End If
        TblOutput = "SELECT ID, IdData, KindOfReport"
        TblOutput = TblOutput & " FROM DateReport"
        TblOutput = TblOutput & " WHERE id = "
        TblOutput = TblOutput & idprogetto
        TblOutput = TblOutput & " And IdData < "
        TblOutput = TblOutput & "CONVERT(DATETIME, '" & Year(DF) & "-" & Month(DF) & "-" & Day(DF) & "', 102)"
        TblOutput = TblOutput & " and KindOfReport = "
        TblOutput = TblOutput & "'Report'"
        TblOutput = TblOutput & " Order by iddata"
        Call rs1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Example: reports on 31/03, 30/06 and 30/09 with a start of 30/06 give PeriodoInizio 2,
        ' PeriodoFine 3 and DataInizioPeriodo 30/09.
        PeriodoInizio = 1
        PeriodoFine = 0
        Do While Not rs1.EOF
            If rs1("iddata").Value < DInizia Then PeriodoInizio = PeriodoInizio + 1
            PeriodoFine = PeriodoFine + 1
            DataInizioPeriodo = rs1("iddata").Value
            rs1.MoveNext()
        Loop
        rs1.Close()
        rs.Close()

    End Sub
    ''' <summary>
    ''' Earliest partitadoppia transaction date, used only when it is later than LaDataDef.
    ''' Otherwise it returns 31/12/1981.
    ''' </summary>
    Function DatMinContab() As Date
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        DatMinContab = DateSerial(1981, 12, 31)
        rs.Open("select min(datatransazione) as iddate from partitadoppia", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNothing.isNt(rs("iddate").Value) Then
                If CDate(rs("iddate").Value) > LaDataDef() Then
                    DatMinContab = rs("iddate").Value
                End If
            End If
        End If
        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Latest transaction date on the account returned by Id_contoApertura. When DataI is given,
    ''' only dates before the bound built by MinoreStringaData count. It defaults to 01/01/1981.
    ''' </summary>
    Function F_DataInizioContab(ByRef DataI As Object) As Date
        Dim rs As ADODB.Recordset
        Dim Sql As String
        rs = New ADODB.Recordset
        F_DataInizioContab = DateSerial(1981, 1, 1)

        Sql = "select max(datatransazione) as iddate from partitadoppia"
        Sql = Sql & " where "
        Sql = Sql & "  (idconto =" & Id_contoApertura() & " )"

        If IsNothing.isNt(DataI) = False Then
            Sql = Sql & " and (datatransazione <" & MinoreStringaData(DataI) & " )"
        End If
        Call rs.Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNothing.isNt(rs("iddate").Value) Then
                F_DataInizioContab = rs("iddate").Value
            End If
        End If
        rs.Close()
        rs = Nothing

    End Function


    ''' <summary>
    ''' Sede sending date from elencosedi. It starts from F_DataBilancio, which is also returned for
    ''' an empty sede or sede 1.
    ''' </summary>
    Public Function LaDataDefSedeSynchro(ByRef C_Sede As Object) As Date
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        On Error Resume Next
        LaDataDefSedeSynchro = F_DataBilancio()
        Dim dbM As Date
        dbM = LaDataDefSedeSynchro
        If IsNothing.isNt(C_Sede) Then Exit Function
        If C_Sede = 1 Then
            Exit Function
        End If

        rs.Open("Select * from elencosedi where idsede = " & Id_SedeGlobale, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNothing.isNt(rs("idDatainvio").Value) Then
                ' Both lookups compare against the balance date, not against the running result.
                ' The C_Sede value therefore replaces the global-sede value even when it is
                ' earlier. Example: balance 31/12/2023, global sede 31/03/2024 and C_Sede
                ' 28/02/2024 give 28/02/2024.
                If rs("idDatainvio").Value > dbM Then

                    LaDataDefSedeSynchro = rs("idDatainvio").Value
                End If

            End If

        End If
        rs.Close()
        rs.Open("Select * from elencosedi where idsede = " & C_Sede, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNothing.isNt(rs("idDatainvio").Value) Then
                If rs("idDatainvio").Value > dbM Then

                    LaDataDefSedeSynchro = rs("idDatainvio").Value

                End If

            End If
        End If
        rs.Close()

    End Function



    ''' <summary>
    ''' Same as LaDataDefSedeSynchro, but it reads elencosedi through cn_Synchro. The C_Sede lookup
    ''' is skipped when F_Coordinamento(C_Sede) is non-zero.
    ''' </summary>
    Public Function LaDataDefSedeSynchroDaHq(ByRef C_Sede As Object) As Date
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        On Error Resume Next
        LaDataDefSedeSynchroDaHq = F_DataBilancio()
        Dim dbM As Date
        dbM = LaDataDefSedeSynchroDaHq
        If IsNothing.isNt(C_Sede) Then Exit Function
        If C_Sede = 1 Then
            Exit Function
        End If
        rs.Open("Select * from elencosedi where idsede = " & Id_SedeGlobale, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rs.EOF Then
            If Not IsNothing.isNt(rs("idDatainvio").Value) Then
                If rs("idDatainvio").Value > dbM Then

                    LaDataDefSedeSynchroDaHq = rs("idDatainvio").Value
                End If

            End If

        End If
        rs.Close()

        ' When this exits early, the result is the global-sede date or the balance date.
        If F_Coordinamento(C_Sede) <> 0 Then Exit Function
        rs.Open("Select * from elencosedi where idsede = " & C_Sede, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNothing.isNt(rs("idDatainvio").Value) Then
                If rs("idDatainvio").Value > dbM Then

                    LaDataDefSedeSynchroDaHq = rs("idDatainvio").Value
                End If

            End If
        End If
        rs.Close()


    End Function

    ''' <summary>
    ''' Returns the date to use for a debit note. An open date is kept, raised to the year's
    ''' contatoreND iddate if that is later, and a counter row for the year is created when missing.
    ''' A locked date is replaced with the following year's counter date, or with the next day.
    ''' </summary>
    Public Function LeggiDataNotaDebito(ByRef DataNota As Date) As Date
        On Error Resume Next
        LeggiDataNotaDebito = DataNota

        ' The error when the column already exists is swallowed by On Error Resume Next, so the
        ' call can run every time.
        EseguiSqlComm("alter table contatorend add anno int null")
        ' Year(DataDef) + 1 relies on DataDef already being set, for example by
        ' DataInizioElaborazione.
        If ControllaDate(DataNota, DataNota, Id_Progetto, Id_SedeGlobale) = False Then
            Stringa = Year(DataDef) + 1
            rrcd30.Open("select * from contatoreND where anno = " & Stringa & " order by ID", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd30.EOF Then
                LeggiDataNotaDebito = rrcd30("iddate").Value
            Else
                LeggiDataNotaDebito = DateSerial(Year(DataNota), Month(DataNota), Day(DataNota) + 1)

            End If
            rrcd30.Close()
        Else
            ' Falls back to today's date with no time part.
            If IsNothing.isNt(LeggiDataNotaDebito) Then LeggiDataNotaDebito = DateSerial(Year(Today), Month(Today), Day(Today))

            ' Clears errors swallowed earlier, such as the ALTER TABLE one, before the counter
            ' lookup.
            Err.Clear()
            rrcd30.Open("select * from contatoreND where anno =" & Year(DataNota), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The first note of a year creates its counter row with Contatore 0. The new row has
            ' no iddate, so the date stays unchanged.
            If rrcd30.EOF Then
                rrcd30.AddNew()
                rrcd30.Fields("Anno").Value = Year(DataNota)
                rrcd30.Fields("Contatore").Value = 0
                rrcd30.Fields("Descrizione").Value = "Note di Debito"
                rrcd30.Update()
            Else
                rrcd30.MoveFirst()
                If Not IsNothing.isNt(rrcd30.Fields("iddate").Value) Then
                    If DataNota < rrcd30.Fields("iddate").Value Then
                        LeggiDataNotaDebito = rrcd30.Fields("iddate").Value
                    End If
                End If
            End If

            rrcd30.Close()
        End If

    End Function

    ''' <summary>
    ''' Records, for each transaction number from N_trans1 to N_Trans2 inclusive, a
    ''' PartitaDoppiaUsers row for UserName and the sede, with Upd 1 when Changing. A reversed range
    ''' inserts nothing.
    ''' </summary>
    Public Sub UserPdMemory(ByVal C_sede As Double, ByVal N_trans1 As Double, ByVal N_Trans2 As Double, ByVal Changing As Boolean)
        Dim DataIns As Date
        Dim N_Trans As Double
        On Error Resume Next
        If IsNothing.isNt(C_sede) Then Exit Sub
        If IsNothing.isNt(N_trans1) Then Exit Sub
        If IsNothing.isNt(N_Trans2) Then Exit Sub
        On Error GoTo 100
        ' The timestamp is taken once, so all rows of one call share the same DataCorr.
        DataIns = Now
        For N_Trans = N_trans1 To N_Trans2

            ' The IF NOT EXISTS guard skips a row already recorded for the same user, sede,
            ' transaction and timestamp. Single quotes in UserName are doubled for the SQL
            ' literal.
            sql = "IF NOT EXISTS (SELECT AccessName from PartitaDoppiaUsers D"
            sql = sql & vbCrLf & " WHERE"
            sql = sql & vbCrLf & " AccessName='" & Replace(UserName, "'", "''") & "'"
            sql = sql & vbCrLf & " AND IdSede = " & C_sede
            sql = sql & vbCrLf & " AND NumeroTransazione =" & N_Trans
            sql = sql & vbCrLf & " AND DataCorr =" & StringaDataEstesa(DataIns)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & "INSERT INTO PartitaDoppiaUsers ("
            sql = sql & vbCrLf & " AccessName"
            sql = sql & vbCrLf & ",IdSede  "
            sql = sql & vbCrLf & ",NumeroTransazione  "
            sql = sql & vbCrLf & ",DataCorr  "
            sql = sql & vbCrLf & ",Upd "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & "VALUES"
            sql = sql & vbCrLf & "('" & Replace(UserName, "'", "''") & "'"
            sql = sql & vbCrLf & ", " & C_sede
            sql = sql & vbCrLf & ", " & N_Trans
            sql = sql & vbCrLf & ", " & StringaDataEstesa(DataIns)
            If Changing = True Then
                sql = sql & vbCrLf & ", 1"
            Else
                sql = sql & vbCrLf & ", 0"
            End If
            sql = sql & vbCrLf & ")"

            cn.Execute(sql)
        Next
        Exit Sub
100:

        ' Shows the error and saves the failing SQL. Resume Next then continues after the failed
        ' Execute, so the loop goes on with the next transaction.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
End Module
