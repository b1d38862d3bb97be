' Converts foreign-currency amounts in the table named PartitaDoppiaDiffCambi plus NomePc into
' euro columns, one year and currency at a time. Each routine first runs a grouped SELECT into the
' shared recordset rrcd30 to find the distinct year and currency pairs, leaving out idValuta 1001.
' For each pair it fetches a year-end rate and runs an UPDATE over that calendar year. Two
' routines use the InforEuro rate and two use the UIC rate, but all four write
' europrelieviInforEuro and eurodepositiInforEuro. They share the sql string, the connection cn
' and rrcd30, so only one may run at a time.
Option Strict Off
Option Explicit On

Imports ADODB

Module GestioneDifferenzecambi


    ''' <summary>
    ''' Scans the rows dated between DataInizio and DataFine and updates them with the InforEuro
    ''' rate. Both the scan and the update are limited to Id_Progetto and C_sede when IsNt reports
    ''' them as set. DataF = 1 takes the year from DataFattura, and any other value takes it from
    ''' DataTransazione.
    ''' </summary>
    Public Sub Applica_InforEuroDCT(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef DataF As Integer, Optional ByRef C_sede As Double = Nothing)

        Dim x As Integer
        Dim ValutaSql As String

        sql = "Select "
        If DataF <> 1 Then
            sql += vbCrLf & " Year(DataTransazione) as Periodo "
        Else
            sql += vbCrLf & " Year(DataFattura) as Periodo "
        End If
        sql += vbCrLf & " , IdValuta "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " PartitaDoppiaDiffCambi" & NomePc & " "
        sql += vbCrLf & " Where "
        ' The window always filters on DataTransazione, even when DataF = 1 takes the year from
        ' DataFattura, so a group's year can fall outside DataInizio to DataFine.
        sql += vbCrLf & "(DataTransazione BETWEEN " & StringaData(DataInizio) & " AND " & StringaData(DataFine) & ")"
        ' Rows in currency 1001 never form a group, so this routine never converts them.
        sql += vbCrLf & " and not (idValuta = 1001)"
        If IsNt(Id_Progetto) = False Then
            sql += vbCrLf & " and (idprogettorendiconto=" & Id_Progetto & ")"
        End If
        If IsNt(C_sede) = False Then
            sql += vbCrLf & " and (idsedecompetenza=" & C_sede & ")"
        End If
        ' Grouping by year and currency gives one row per pair, so each pair gets exactly one rate
        ' lookup and one UPDATE.
        sql += vbCrLf & " GROUP BY "
        If DataF <> 1 Then
            sql += vbCrLf & " Year(DataTransazione)  "
        Else
            sql += vbCrLf & " Year(DataFattura)  "
        End If

        sql += vbCrLf & " , IdValuta "
        On Error GoTo L1

        rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passo_attuale = 0
        ' An empty scan shows S_NoRcd, releases the recordsets through Close_rrcd and returns
        ' without updating anything.
        If rrcd30.EOF Then
            MsgBox(S_NoRcd)
            Call Close_rrcd()
            Exit Sub
        Else
            Passi = 2777.777777777778
            Passo_attuale = 0
        End If

        Do While Not rrcd30.EOF
            x = rrcd30.Fields("IdValuta").Value
            ValutaSql = F_ValutaIso(x)

            Dim tasso As Double
            Dim numtasso As Long
            Dim appDaTaFine As Date
            Dim Anno2 As String
            Dim appDaTaInzio As Date

            Anno2 = ""
            appDaTaFine = Nothing
            appDaTaInzio = Nothing
            tasso = 0
            numtasso = 0
            Anno2 = rrcd30.Fields("Periodo").Value
            ' The rate is read for 31 December of the group's year, and the same 1 January to 31
            ' December span bounds the UPDATE below.
            appDaTaFine = DateSerial(CInt(Anno2), 12, 31)
            appDaTaInzio = DateSerial(CInt(Anno2), 1, 1)
            tasso = F_TassoInforEuroDiffCambi(ValutaSql, appDaTaFine)

            ' The rate is truncated, not rounded, to four decimals. For example, tasso 1.23456
            ' gives 12345.6, and Int makes that 12345. The UPDATE then computes
            ' amount*10000/12345, so an amount of 100 becomes 81.0045, which is stored as 81.00.
            numtasso = Int(tasso * 10000)


            ' When IsNt holds for numtasso, the group is passed over with no message, and its euro
            ' columns keep whatever they held before.
            If (IsNt(numtasso)) Then

            Else

                sql = " UPDATE PartitaDoppiaDiffCambi" & NomePc & " SET"
                sql += vbCrLf & " europrelieviInforEuro=round(importoprelievi*10000/ " & numtasso & ", 2)"
                sql += vbCrLf & ", eurodepositiInforEuro=round(importodepositi*10000/ " & numtasso & ", 2)"
                sql += vbCrLf & " Where "
                If (DataF <> 1) Then
                    sql += vbCrLf & " (datatransazione "
                Else
                    sql += vbCrLf & "  (DataFattura "
                End If

                ' The UPDATE covers the whole calendar year of the group, so rows of that year
                ' outside DataInizio to DataFine are rewritten too.
                sql += vbCrLf & " between  " & StringaData(appDaTaInzio) & " and  " & StringaData(appDaTaFine) & ")"
                sql += vbCrLf & " and  (idValuta =" & x & ")"
                If IsNt(Id_Progetto) = False Then
                    sql += vbCrLf & " and (idprogettorendiconto=" & Id_Progetto & ")"
                End If
                If IsNt(C_sede) = False Then
                    sql += vbCrLf & " and (idsedecompetenza=" & C_sede & ")"
                End If

                ' Each group's UPDATE runs on its own with no transaction here, so a failure part
                ' way through leaves the earlier groups already converted.
                cn.Execute(sql)
            End If
            rrcd30.MoveNext()

        Loop

        rrcd30.Close()
        ' Errors are ignored from here on, because rrcd13 and rrcd10 are never opened in this
        ' routine and may already be closed.
        On Error Resume Next
        rrcd13.Close()
        rrcd10.Close()
        Exit Sub
' Shows the error and saves the current sql text, which is the SELECT or the last UPDATE built.
' Resume Next then continues after the failing statement, so a failed UPDATE skips only its own
' group.
L1:
        MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)

        Resume Next
    End Sub
    ''' <summary>
    ''' Same as Applica_InforEuroDCT, but the update is limited by the group's year only, not by
    ''' project or office.
    ''' </summary>
    Public Sub Applica_InforEuroDifC(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef DataF As Integer, Optional ByRef C_sede As Double = Nothing)
        Dim x As Integer
        Dim ValutaSql As String

        sql = "Select "
        If DataF <> 1 Then
            sql += vbCrLf & " Year(DataTransazione) as Periodo "
        Else
            sql += vbCrLf & " Year(DataFattura) as Periodo "
        End If
        sql += vbCrLf & " , IdValuta "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " PartitaDoppiaDiffCambi" & NomePc & ""
        sql += vbCrLf & " Where "
        sql += vbCrLf & "(DataTransazione BETWEEN " & StringaData(DataInizio) & " AND " & StringaData(DataFine) & ")"
        sql += vbCrLf & " and not (idValuta = 1001)"
        If IsNt(Id_Progetto) = False Then
            sql += vbCrLf & " and (idprogettorendiconto=" & Id_Progetto & ")"
        End If
        If IsNt(C_sede) = False Then
            sql += vbCrLf & " and (idsedecompetenza=" & C_sede & ")"
        End If
        sql += vbCrLf & " GROUP BY "
        If DataF <> 1 Then
            sql += vbCrLf & " Year(DataTransazione)  "
        Else
            sql += vbCrLf & " Year(DataFattura)  "
        End If
        sql += vbCrLf & " , IdValuta "
        ' Errors raised while the SELECT text was being built are not caught by this handler.
        On Error GoTo L1

        rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passo_attuale = 0
        If rrcd30.EOF Then
            MsgBox(S_NoRcd)
            Call Close_rrcd()
            Exit Sub
        Else
            ' Passi and Passo_attuale are shared outside this module, and this routine only resets
            ' them.
            Passi = 2777.777777777778
            Passo_attuale = 0
        End If

        Do While Not rrcd30.EOF
            x = rrcd30.Fields("IdValuta").Value
            ValutaSql = F_ValutaIso(x)

            Dim tasso As Double = 0
            Dim numtasso As Long = 0
            Dim appDaTaFine As Date = Nothing
            Dim Anno2 As String = ""
            Dim appDaTaInzio As Date = Nothing

            Anno2 = rrcd30.Fields("Periodo").Value
            appDaTaFine = DateSerial(CInt(Anno2), 12, 31)
            appDaTaInzio = DateSerial(CInt(Anno2), 1, 1)
            ' Uses the same InforEuro year-end lookup as Applica_InforEuroDCT, so the two routines
            ' compute the same figures and differ only in which rows they rewrite.
            tasso = F_TassoInforEuroDiffCambi(ValutaSql, appDaTaFine)

            numtasso = Int(tasso * 10000)


            If (IsNt(numtasso)) Then

            Else

                sql = " UPDATE PartitaDoppiaDiffCambi" & NomePc & "  SET"
                ' Uses the same scaled-rate formula as the other routines, for example 250 at
                ' numtasso 9000 gives 250*10000/9000 = 277.777…, stored as 277.78.
                sql += vbCrLf & " europrelieviInforEuro=round(importoprelievi*10000/ " & numtasso & ", 2)"
                sql += vbCrLf & ", eurodepositiInforEuro=round(importodepositi*10000/ " & numtasso & ", 2)"
                sql += vbCrLf & " Where "

                If (DataF <> 1) Then
                    sql += vbCrLf & " (datatransazione "
                Else
                    sql += vbCrLf & "  (DataFattura "
                End If
                sql += vbCrLf & " between  " & StringaData(appDaTaInzio) & " and  " & StringaData(appDaTaFine) & ")"
                ' This rewrites the rows of the currency in the group's year, in every project
                ' and office.
                sql += vbCrLf & " and (idValuta =" & x & ")"
                ' Because the project and office filters are left out here, a run limited to one
                ' project can change other projects' rows of the same currency and year.
                cn.Execute(sql)
            End If
            rrcd30.MoveNext()

        Loop

        rrcd30.Close()
        On Error Resume Next
        rrcd13.Close()
        rrcd10.Close()
        Exit Sub
L1:
        ' Logs the failing statement and resumes, so the loop carries on with the remaining
        ' groups.
        MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)

        Resume Next

    End Sub
    ''' <summary>
    ''' Follows Applica_InforEuroDCT step for step, but takes the rate from F_TassoUICDiffCambi. The
    ''' result still goes into the InforEuro columns, so running either routine overwrites the
    ''' other's figures.
    ''' </summary>
    Public Sub Applica_UICDCT(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef DataF As Integer, Optional ByRef C_sede As Double = Nothing)

        Dim x As Integer
        Dim ValutaSql As String

        sql = "Select "
        If DataF <> 1 Then
            sql += vbCrLf & " Year(DataTransazione) as Periodo "
        Else
            sql += vbCrLf & " Year(DataFattura) as Periodo "
        End If
        sql += vbCrLf & " , IdValuta "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " PartitaDoppiaDiffCambi" & NomePc
        sql += vbCrLf & " Where "
        ' As in the InforEuro routine, the window is on DataTransazione whatever DataF chooses.
        sql += vbCrLf & "(DataTransazione BETWEEN " & StringaData(DataInizio) & " AND " & StringaData(DataFine) & ")"
        sql += vbCrLf & " and not (idValuta = 1001)"
        If IsNt(Id_Progetto) = False Then
            sql += vbCrLf & " and (idprogettorendiconto=" & Id_Progetto & ")"
        End If
        If IsNt(C_sede) = False Then
            sql += vbCrLf & " and (idsedecompetenza=" & C_sede & ")"
        End If
        sql += vbCrLf & " GROUP BY "
        If DataF <> 1 Then
            sql += vbCrLf & " Year(DataTransazione)  "
        Else
            sql += vbCrLf & " Year(DataFattura)  "
        End If

        sql += vbCrLf & " , IdValuta "
        On Error GoTo L1

        rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passo_attuale = 0
        If rrcd30.EOF Then
            MsgBox(S_NoRcd)
            Call Close_rrcd()
            Exit Sub
        Else
            ' The progress counters are reset before the loop, and nothing in this routine
            ' advances Passo_attuale.
            Passi = 2777.777777777778
            Passo_attuale = 0
        End If

        Do While Not rrcd30.EOF
            x = rrcd30.Fields("IdValuta").Value
            ValutaSql = F_ValutaIso(x)

            Dim tasso As Double = 0
            Dim numtasso As Long = 0
            Dim appDaTaFine As Date = Nothing
            Dim Anno2 As String = ""
            Dim appDaTaInzio As Date = Nothing

            Anno2 = rrcd30.Fields("Periodo").Value
            appDaTaFine = DateSerial(CInt(Anno2), 12, 31)
            appDaTaInzio = DateSerial(CInt(Anno2), 1, 1)
            ' The UIC rate is read for 31 December of the group's year, so every row in that year
            ' and currency is converted with the same rate.
            tasso = F_TassoUICDiffCambi(ValutaSql, appDaTaFine)

            numtasso = Int(tasso * 10000)


            ' A group passes this check only with a usable scaled rate. Otherwise its rows keep
            ' their previous euro values.
            If (IsNt(numtasso)) Then

            Else

                sql = " UPDATE PartitaDoppiaDiffCambi" & NomePc & " SET"
                ' The same four-decimal scaling as above: tasso 0.85 gives numtasso 8500, and 100
                ' becomes 100*10000/8500 = 117.647…, stored as 117.65.
                sql += vbCrLf & " europrelieviInforEuro=round(importoprelievi*10000/ " & numtasso & ", 2)"
                sql += vbCrLf & ", eurodepositiInforEuro=round(importodepositi*10000/ " & numtasso & ", 2)"
                sql += vbCrLf & " Where "
                If (DataF <> 1) Then
                    sql += vbCrLf & " (datatransazione "
                Else
                    sql += vbCrLf & "  (DataFattura "
                End If


                sql += vbCrLf & " between  " & StringaData(appDaTaInzio) & " and  " & StringaData(appDaTaFine) & ")"
                sql += vbCrLf & " and  (idValuta =" & x & ")"
                If IsNt(Id_Progetto) = False Then
                    sql += vbCrLf & " and (idprogettorendiconto=" & Id_Progetto & ")"
                End If
                If IsNt(C_sede) = False Then
                    sql += vbCrLf & " and (idsedecompetenza=" & C_sede & ")"
                End If

                ' Only rows matching the group's year, currency, project and office are rewritten,
                ' mirroring the scan filters.
                cn.Execute(sql)
            End If
            rrcd30.MoveNext()

        Loop

        rrcd30.Close()
        On Error Resume Next
        rrcd13.Close()
        rrcd10.Close()
        Exit Sub
L1:

        ' The saved sql is the statement that was being run when the error occurred, for example
        ' the UPDATE of the current group.
        MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)

        Resume Next
    End Sub
    ''' <summary>
    ''' Recomputes every year and currency in the table with the UIC rate. There is no date, project
    ''' or office filter in the scan or in the update, and DataInizio and DataFine are not used.
    ''' </summary>
    Public Sub Applica_UICDifC(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef DataF As Integer)

        Dim x As Integer

        sql = "Select "
        If DataF <> 1 Then
            sql += vbCrLf & " Year(DataTransazione) as Periodo "
        Else
            sql += vbCrLf & " Year(DataFattura) as Periodo "
        End If
        sql += vbCrLf & " , IdValuta "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " PartitaDoppiaDiffCambi" & NomePc
        sql += vbCrLf & " Where "

        ' 1001 is the only exclusion, so the scan returns each year and currency present anywhere
        ' in the table.
        sql += vbCrLf & " not (idValuta = 1001)"

        sql += vbCrLf & " GROUP BY "
        If DataF <> 1 Then
            sql += vbCrLf & " Year(DataTransazione)  "
        Else
            sql += vbCrLf & " Year(DataFattura)  "
        End If

        sql += vbCrLf & " , IdValuta "
        On Error GoTo L1

        rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passo_attuale = 0
        If rrcd30.EOF Then
            MsgBox(S_NoRcd)
            Call Close_rrcd()
            Exit Sub
        Else
            Passi = 2777.777777777778
            Passo_attuale = 0
        End If

        Do While Not rrcd30.EOF
            x = rrcd30.Fields("IdValuta").Value

            Dim ValutaSql As String
            ValutaSql = F_ValutaIso(x)

            Dim tasso As Double = 0
            Dim numtasso As Long = 0
            Dim appDaTaFine As Date = Nothing
            Dim Anno2 As String = ""
            Dim appDaTaInzio As Date = Nothing

            Anno2 = rrcd30.Fields("Periodo").Value
            appDaTaFine = DateSerial(CInt(Anno2), 12, 31)
            appDaTaInzio = DateSerial(CInt(Anno2), 1, 1)
            tasso = F_TassoUICDiffCambi(ValutaSql, appDaTaFine)

            numtasso = Int(tasso * 10000)

            ' Unlike the other routines, this one names the currency id of a skipped group, so the
            ' user can see which rate was missing.
            If (IsNt(numtasso)) Then
                MsgBox("Wrong Exchange rate " & x)

            Else

                sql = " UPDATE PartitaDoppiaDiffCambi" & NomePc & " SET"
                sql += vbCrLf & " europrelieviInforEuro=round(importoprelievi  *10000/" & numtasso & " , 2)"
                sql += vbCrLf & ", eurodepositiInforEuro=round(importodepositi *10000/" & numtasso & " , 2)"
                sql += vbCrLf & " Where "

                If (DataF <> 1) Then
                    sql += vbCrLf & " (datatransazione "
                Else
                    sql += vbCrLf & "  (DataFattura "
                End If
                ' The span is the full calendar year of the group, which matches the unfiltered
                ' scan.
                sql += vbCrLf & " between  " & StringaData(appDaTaInzio) & " and  " & StringaData(appDaTaFine) & ")"

                ' This rewrites the rows of the currency in the group's year, in every project
                ' and office.
                sql += vbCrLf & " and (idValuta =" & x & ")"

                ' Each UPDATE is committed as it runs, so an interrupted run leaves a mix of new
                ' and old values across groups.
                cn.Execute(sql)
            End If
            rrcd30.MoveNext()

        Loop

        rrcd30.Close()
        On Error Resume Next
        rrcd13.Close()
        rrcd10.Close()
        Exit Sub
L1:
        ' After the message and the log entry, Resume Next carries on with the next statement, so
        ' the remaining groups are still processed.
        MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)

        Resume Next
    End Sub

End Module
