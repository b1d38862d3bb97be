' Two passes convert the double-entry rows of one year whose IsoValuta is still empty into each
' project's report currency. One takes rates from cambiun and treats usd specially; the other
' takes them from CambiInfoEuro and treats euro specially. Each pass groups the rows by project,
' report currency, date and row currency, and derives one rate per group from the latest rate
' starting before that date. It then writes the converted deposit and withdrawal amounts and the
' report currency's code with one UPDATE. Both share the module-level rrcd1, rrcd0, sql, TblInput
' and cn, so rrcd0 is closed after every lookup before it is reopened.
Imports ADODB

Partial Module UpdatePrevisionali

    ''' <summary>
    ''' Converts each open group with cambiun rates: a usd report currency takes the row currency's
    ''' rate directly, otherwise the row currency's rate is divided by the report currency's rate,
    ''' and equal currencies give 1.
    ''' </summary>
    Public Sub ApplicaUnPianFin(Anno As Integer)
        On Error GoTo Errore_Da_Gestire
        Dim Giro As Double
        Dim Fallito As Boolean
        Dim isovaluta As String, IsoValutaReport As String
        ' GROUP BY yields one record per project, report currency, date and row currency, so the
        ' rate is looked up once per group rather than once per row.
        sql = "SELECT PP.IdProgettorendiconto, p.idvalutareport, DataTransazione, IdValuta" &
            " FROM partitadoppia PP Inner join progetti P on p.id= pp.idprogettorendiconto "
        sql = sql & vbCrLf & " where IsoValuta Is Null"

        sql = sql & vbCrLf & " And p.idvalutareport > 1001 "
        sql = sql & vbCrLf & " And Year(datatransazione) =" & Anno
        sql = sql & vbCrLf & " GROUP BY PP.IdProgettorendiconto, p.idvalutareport, DataTransazione, IdValuta"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' If the outer query did not open, nothing is converted and rrcd1 needs no closing.
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateOpen Then Exit Sub
        While Not rrcd1.EOF
            Dim IdProgetto As Double = rrcd1!IdProgettorendiconto.Value
            Dim ValutaReport As Double = rrcd1!idvalutareport.Value
            Dim ValutaRendiconto As Double = rrcd1!IdValuta.Value
            Dim DataTrans As Date = rrcd1!DataTransazione.Value
            ' DateSerial drops the time of day, so the rate lookup and the UPDATE filter both work
            ' on the calendar date alone.
            DataTrans = DateSerial(Year(DataTrans), Month(DataTrans), Day(DataTrans))
            ' The names are crossed: isovaluta receives the report currency's code and
            ' IsoValutaReport the row currency's code.
            isovaluta = F_ValutaIso(ValutaReport)
            IsoValutaReport = F_ValutaIso(ValutaRendiconto)
            ' Both are reset for every group, so neither a rate nor an error flag from the
            ' previous group carries over.
            Giro = 1
            Fallito = False
            ' With LCase and no wildcard characters in the pattern, Like acts as a
            ' case-insensitive equality test.
            If LCase(isovaluta) Like "usd" Then
                TblInput = "SELECT   Inizio, Fine, IdProgetto, "
                TblInput = TblInput & " Tasso, TassoCalcolato"
                TblInput = TblInput & " FROM cambiun where"

                TblInput = TblInput & " isoValuta Like '" & Replace(LCase(IsoValutaReport), "'", "''") & "'"
                TblInput = TblInput & " and Inizio < " & MinoreStringaData(DataTrans)
                ' Sorting by inizio descending and reading only the first record picks the most
                ' recent rate that began before the transaction date; with none, Giro stays 1.
                TblInput = TblInput & " order by inizio desc"
                rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd0.EOF Then
                    Giro = rrcd0!Tasso.Value
                End If
                rrcd0.Close()
                If IsNt(Giro) Then Giro = 1
            Else ' Not e Usd

                TblInput = "SELECT   Inizio, Fine, IdProgetto, "
                TblInput = TblInput & " Tasso, TassoCalcolato" ' Da inserire solo se per EURO
                TblInput = TblInput & " FROM cambiun where"
                TblInput = TblInput & " isoValuta like '" & Replace(LCase(IsoValutaReport), "'", "''") & "'"

                TblInput = TblInput & " and Inizio < " & MinoreStringaData(DataTrans)
                TblInput = TblInput & " order by inizio desc"
                rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd0.EOF Then
                    Giro = rrcd0!Tasso.Value
                End If
                rrcd0.Close()
                If IsNt(Giro) Then Giro = 1
                ' A usd row currency looked up usd's own rate first; dividing by the report
                ' currency's rate gives the cross rate, e.g. 1 / 0.8 = 1.25.
                If LCase(IsoValutaReport) Like "usd" Then
                    TblInput = "SELECT   Inizio, Fine, "
                    TblInput = TblInput & " Tasso, TassoCalcolato"
                    TblInput = TblInput & " FROM cambiun where"

                    TblInput = TblInput & " isoValuta like '" & Replace(LCase(isovaluta), "'", "''") & "'"
                    TblInput = TblInput & " and Inizio < " & MinoreStringaData(DataTrans)
                    TblInput = TblInput & " order by inizio desc"
                    rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        ' If the report currency has no rate before the date, Giro keeps the
                        ' undivided first rate.
                        Giro = Giro / rrcd0!Tasso.Value
                    End If
                    rrcd0.Close()
                Else
                    ' For two different non-usd currencies Giro is rate(row) / rate(report); e.g.
                    ' 1.2 and 0.8 give 1.5. Equal codes skip the second lookup.
                    If Not LCase(IsoValutaReport) Like LCase(isovaluta) Then
                        TblInput = "SELECT   Inizio, Fine, "
                        TblInput = TblInput & " Tasso, TassoCalcolato"
                        TblInput = TblInput & " FROM cambiun where"

                        TblInput = TblInput & " isoValuta like '" & Replace(isovaluta, "'", "''") & "'"
                        TblInput = TblInput & " and Inizio < " & MinoreStringaData(DataTrans)
                        TblInput = TblInput & " order by inizio desc"
                        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        If Not rrcd0.EOF Then
                            Giro = Giro / rrcd0!Tasso.Value
                        End If
                        rrcd0.Close()
                    Else
                        Giro = 1
                    End If
                End If
            End If
            ' A group is written only when a usable rate exists and no runtime error was flagged
            ' for it.
            If Not IsNt(Giro) AndAlso Not Fallito Then
                Dim Giro1 As Integer
                ' Giro is kept to four decimals as a whole number: 1.5 becomes 15000, so a deposit
                ' of 300 gives 300 * 10000 / 15000 = 200. The Integer conversion rounds, and a
                ' Giro above about 214748 overflows into the error handler.
                Giro1 = Giro * 10000
                ' Once IsoValuta is filled, these rows no longer match the Is Null selection, so
                ' rerunning the same year skips groups already converted.
                sql = "UPDATE PARTITADOPPIA Set IsoValuta ='" & Replace(isovaluta, "'", "''") & "'"
                sql = sql & vbCrLf & ", Darerendiconto = Importodepositi *10000 /" & Giro1
                sql = sql & vbCrLf & ", Avererendiconto = ImportoPrelievi *10000 /" & Giro1

                sql = sql & vbCrLf & " WHERE"
                ' The filter repeats the group's own key; the report currency needs no condition
                ' because it comes from the project.
                sql = sql & vbCrLf & " idProgettorendiconto =" & IdProgetto
                sql = sql & vbCrLf & " and idvaluta  =" & ValutaRendiconto
                sql = sql & vbCrLf & " AND Datatransazione  =" & StringaData(DataTrans)
                ' Locked rows get neither amounts nor IsoValuta, so their group is selected again
                ' in later runs.
                sql = sql & vbCrLf & " and (ReportLocked =0 or ReportLocked is null) "

                cn.Execute(sql)
            End If
            rrcd1.MoveNext()
        End While
        rrcd1.Close()
        Exit Sub
Errore_Da_Gestire:
        ' Any runtime error continues at the following statement and leaves the current group
        ' unconverted, so one failing group does not stop the loop.
        Fallito = True
        Resume Next
    End Sub


    ''' <summary>
    ''' Follows the same steps as ApplicaUnPianFin, but with CambiInfoEuro rates and euro in place
    ''' of usd. It keeps six decimals in a Long instead of four in an Integer.
    ''' </summary>
    Public Sub ApplicaIEPianFin(Anno As Integer)

        On Error GoTo Errore_Da_Gestire

        Dim Giro As Double
        Dim Fallito As Boolean
        Dim isovaluta As String, IsoValutaReport As String
        sql = "SELECT PP.IdProgettorendiconto, p.idvalutareport, DataTransazione, IdValuta" &
            " FROM partitadoppia PP Inner join progetti P on p.id= pp.idprogettorendiconto "
        sql = sql & vbCrLf & " where IsoValuta Is Null"

        sql = sql & vbCrLf & " And p.idvalutareport > 1001 "
        sql = sql & vbCrLf & " And Year(datatransazione) =" & Anno
        sql = sql & vbCrLf & " GROUP BY PP.IdProgettorendiconto, p.idvalutareport, DataTransazione, IdValuta"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateOpen Then Exit Sub
        While Not rrcd1.EOF
            Dim IdProgetto As Double = rrcd1!IdProgettorendiconto.Value
            Dim ValutaReport As Double = rrcd1!idvalutareport.Value
            Dim ValutaRendiconto As Double = rrcd1!IdValuta.Value
            Dim DataTrans As Date = rrcd1!DataTransazione.Value
            DataTrans = DateSerial(Year(DataTrans), Month(DataTrans), Day(DataTrans))

            isovaluta = F_ValutaIso(ValutaReport)
            IsoValutaReport = F_ValutaIso(ValutaRendiconto)
            Giro = 1
            Fallito = False
            ' When the report currency is euro, the row currency's rate is the whole conversion
            ' factor.
            If LCase(isovaluta) Like "euro" Then
                TblInput = "SELECT   Inizio, Fine, IdProgetto, "
                TblInput = TblInput & " Tasso, TassoCalcolato"
                TblInput = TblInput & " FROM CambiInfoEuro where"

                TblInput = TblInput & " isoValuta Like '" & Replace(LCase(IsoValutaReport), "'", "''") & "'"
                TblInput = TblInput & " and Inizio < " & MinoreStringaData(DataTrans)
                TblInput = TblInput & " order by inizio desc"
                rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd0.EOF Then
                    Giro = rrcd0!Tasso.Value
                End If
                rrcd0.Close()
                If IsNt(Giro) Then Giro = 1
            Else ' Not e Euro

                ' Only Tasso is read, since the first record's rate is all the calculation uses.
                TblInput = "SELECT   Inizio, Fine, "
                TblInput = TblInput & " Tasso"
                TblInput = TblInput & " FROM CambiInfoEuro where"
                TblInput = TblInput & " isoValuta like '" & Replace(LCase(IsoValutaReport), "'", "''") & "'"
                TblInput = TblInput & " and Inizio < " & MinoreStringaData(DataTrans)
                TblInput = TblInput & " order by inizio desc"
                rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd0.EOF Then
                    Giro = rrcd0!Tasso.Value
                End If
                rrcd0.Close()
                If IsNt(Giro) Then Giro = 1

                ' A euro row currency first read euro's own rate; dividing by the report
                ' currency's rate gives the cross rate, e.g. 1 / 1.25 = 0.8.
                If LCase(IsoValutaReport) Like "euro" Then
                    TblInput = "SELECT   Inizio, Fine, "
                    TblInput = TblInput & " Tasso"
                    TblInput = TblInput & " FROM CambiInfoEuro where"

                    TblInput = TblInput & " isoValuta like '" & Replace(LCase(isovaluta), "'", "''") & "'"
                    TblInput = TblInput & " and Inizio < " & MinoreStringaData(DataTrans)
                    TblInput = TblInput & " order by inizio desc"
                    rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        Giro = Giro / rrcd0!Tasso.Value
                    End If
                    rrcd0.Close()
                Else
                    ' Different currencies give rate(row) / rate(report); identical codes leave
                    ' the amounts at a factor of 1.
                    If Not LCase(IsoValutaReport) Like LCase(isovaluta) Then
                        TblInput = "SELECT   Inizio, Fine, "
                        TblInput = TblInput & " Tasso"
                        TblInput = TblInput & " FROM CambiInfoEuro where"

                        TblInput = TblInput & " isoValuta like '" & Replace(isovaluta, "'", "''") & "'"
                        TblInput = TblInput & " and Inizio < " & MinoreStringaData(DataTrans)
                        TblInput = TblInput & " order by inizio desc"
                        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        If Not rrcd0.EOF Then
                            Giro = Giro / rrcd0!Tasso.Value
                        End If
                        rrcd0.Close()
                    Else
                        Giro = 1
                    End If
                End If
            End If
            ' The same guard as in the first pass: a rate must be present and no error flagged for
            ' this group.
            If Not IsNt(Giro) AndAlso Not Fallito Then
                Dim Giro1 As Long
                ' Six decimals are kept here, so Giro must stay below about 9.2e12 to fit a
                ' Long. E.g. Giro 1.0857 gives 1085700, and 100 becomes 100 * 1000000 / 1085700
                ' ≈ 92.11.
                Giro1 = Giro * 1000000
                ' Filling IsoValuta takes the converted rows out of the outer selection for later
                ' runs of the same year.
                sql = "UPDATE PARTITADOPPIA Set IsoValuta ='" & Replace(isovaluta, "'", "''") & "'"
                sql = sql & vbCrLf & ", Darerendiconto = Importodepositi *1000000 /" & Giro1
                sql = sql & vbCrLf & ", Avererendiconto = ImportoPrelievi *1000000 /" & Giro1

                sql = sql & vbCrLf & " WHERE"
                sql = sql & vbCrLf & " idProgettorendiconto =" & IdProgetto
                sql = sql & vbCrLf & " and idvaluta  =" & ValutaRendiconto
                sql = sql & vbCrLf & " AND Datatransazione  =" & StringaData(DataTrans)
                ' Locked rows keep their amounts and their empty IsoValuta, so their group will be
                ' offered again in later runs.
                sql = sql & vbCrLf & " and (ReportLocked =0 or ReportLocked is null) "

                cn.Execute(sql)
            End If
            rrcd1.MoveNext()
        End While
        ' rrcd1 is released only after the last group; rrcd0 was already closed after each lookup.
        rrcd1.Close()
        Exit Sub
Errore_Da_Gestire:
        ' A failing group is left unconverted, and the loop goes on with the next one.
        Fallito = True
        Resume Next
    End Sub

End Module
