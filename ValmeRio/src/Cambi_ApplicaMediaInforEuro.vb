' Computes exchange rates for the chosen project, stores them in the cambi table and rewrites
' converted amounts in PartitaDoppia, from a form where the user picks the project and the date
' column. Command1_Click asks for confirmation and then runs Compute_MediaInforEuro. That method
' splits the accounting span into twelve periods bounded by ArrDate, averages CambiInfoEuro rates
' per currency for each period, stores each average in cambi and converts the matching
' PartitaDoppia rows. ControllaQuadratura is then called over a range of several years.
' Carica_DateIE instead builds one cambi row per calendar month and currency, taking each rate
' from CambiUIC or CambiInfoEuro. Both methods share Id_Progetto, the sql and TblInput strings,
' the recordsets rrcd2 to rrcd20 and the progress counters, and both call Close_rrcd.
Imports ADODB

Partial Friend Class Cambi_ApplicaMediaInforEuro
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the start of the averaging window for the first period, the first day of the month in
    ''' which F_DateStartContab falls; it is assigned only when i is 1.
    ''' </summary>
    Dim DataComodo As Date

    ''' <summary>
    ''' For each currency of the project's sede that is not excluded as local or euro, clears
    ''' uncalculated cambi rows and then writes one row per calendar month from the project's start
    ''' month to its extended end date. Each row's rate comes from the monthly source table when a
    ''' row exists there, or stays at 1. On an error it shows the message and resumes with the next
    ''' statement, so the month and currency loops keep going.
    ''' </summary>
    Private Sub Carica_DateIE()
        ' Runs before rrcd2 is opened here and again before the method exits.
        Call Close_rrcd()

        On Error GoTo errori

        ' Lists the project's currencies with the project's start and extended end dates. Without
        ' wildcards, Not Like acts as an inequality, which is why each spelling of euro is listed
        ' separately. The GROUP BY returns one row per distinct currency.
        TblInput = "select "
        TblInput = TblInput + " valuteloco.id as idValuta, "
        TblInput = TblInput + " valuteloco.descrizione, "
        TblInput = TblInput + " progetti.id,"
        TblInput = TblInput + " progetti.idsede,"
        TblInput = TblInput + " progetti.IdDateStart AS DataInizio,"
        TblInput = TblInput + " progetti.IdDateProroga AS DataFine "
        TblInput = TblInput + " from "
        TblInput = TblInput + " progetti "
        TblInput = TblInput + " INNER JOIN valuteloco"
        TblInput = TblInput + " ON progetti.IdSede = valuteloco.IdSede "
        TblInput = TblInput + " Where "
        TblInput = TblInput + " progetti.id = " + CStr(Id_Progetto)
        TblInput = TblInput + " and "
        TblInput = TblInput + " ((  "
        TblInput = TblInput + " (valuteloco.Descrizione) Not Like 'local' "
        TblInput = TblInput + " And "
        TblInput = TblInput + " (valuteloco.Descrizione) Not Like 'euro' "
        TblInput = TblInput + " And "
        TblInput = TblInput + " (valuteloco.Descrizione) Not Like 'Euro' "
        TblInput = TblInput + " And "
        TblInput = TblInput + " (valuteloco.Descrizione) Not Like 'EURO' "
        TblInput = TblInput + " )) "
        TblInput = TblInput + " group by "
        TblInput = TblInput + " valuteloco.id, "
        TblInput = TblInput + " valuteloco.descrizione, "
        TblInput = TblInput + " progetti.id,"
        TblInput = TblInput + " progetti.idsede,"
        TblInput = TblInput + " progetti.IdDateStart,"
        TblInput = TblInput + " progetti.IdDateProroga "

        ' A keyset cursor is needed because the code below relies on MoveLast and RecordCount.
        rrcd2.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ProgressBar1.Visible = True

        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True

            ' Moving to the last record makes RecordCount reliable. MoveFirst below then rewinds
            ' for the loop.
            rrcd2.MoveLast()
            Passi = rrcd2.RecordCount
            ' The total step count is currencies × months, using the first row's dates. With 2
            ' currencies over a 12-month span and Maximum 100, Passi is 100/24 ≈ 4.17 per month.
            Passi = Passi * DateDiff(DateInterval.Month, rrcd2.Fields.Item("DataInizio").Value, rrcd2.Fields.Item("DataFine").Value)
            Passi = ProgressBar1.Maximum / Passi
            Passo_attuale = 0

            rrcd2.MoveFirst()
        End If
        Do While Not rrcd2.EOF

            ' The counter resets for each currency, so the bar refills once per currency instead
            ' of once for the whole run.
            Passo_attuale = 0

            ' Rows with TassoCalcolato set are kept. The month loop below finds such a row and
            ' only refreshes its Tasso and Fine, while all other months are rebuilt from scratch.
            Call EseguiSqlComm("delete from cambi where idprogetto = " & Id_Progetto & " and idValuta = " & rrcd2.Fields.Item("IdValuta").Value & " and (tassocalcolato = 0 or tassocalcolato is null)")


            Dim DataInizio As Date
            Dim DataFine As Date


            ' Aligns the range to whole months. A start of 14 March gives DataInizio = 1 March and
            ' DataFine = DateSerial(year, 4, 0) = 31 March, because day 0 rolls back to the last
            ' day of the previous month.
            DataInizio = DateSerial(Year(rrcd2.Fields.Item("DataInizio").Value), Month(rrcd2.Fields.Item("DataInizio").Value), 1)
            DataFine = DateSerial(Year(rrcd2.Fields.Item("DataInizio").Value), Month(rrcd2.Fields.Item("DataInizio").Value) + 1, 0)


            Do While DataInizio <= CDate(rrcd2.Fields.Item("DataFine").Value)

                ' Finds the cambi row for this currency, project and month. AND binds tighter than
                ' OR, so the filter is (inizio equals the first day) OR (inizio in the same year
                ' and month), and the whole is then ANDed with the project.
                sql = "Select "
                sql = sql & vbCrLf & " * from cambi"
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " IdValuta = " & rrcd2.Fields.Item("IdValuta").Value
                sql = sql & vbCrLf & " and"
                sql = sql & vbCrLf & " ((inizio = " & StringaData(DataInizio)
                sql = sql & vbCrLf & ") or"
                sql = sql & vbCrLf & " year(inizio) = " & CStr(Year(DataInizio))
                sql = sql & vbCrLf & " and"
                sql = sql & vbCrLf & " month(inizio) = " & CStr(Month(DataInizio))
                sql = sql & vbCrLf & ") and"
                sql = sql & vbCrLf & " idprogetto = " + CStr(Id_Progetto)

                rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


                With rrcd10
                    ' New rows start with Tasso 1 and TassoCalcolato 0, so a month with no rate in
                    ' the source table keeps a rate of 1.
                    If .EOF Then
                        .AddNew()
                        .Fields.Item("IdValuta").Value = rrcd2.Fields.Item("IdValuta").Value
                        .Fields.Item("idsede").Value = rrcd2.Fields.Item("idsede").Value
                        .Fields.Item("idprogetto").Value = Id_Progetto
                        .Fields.Item("TassoCalcolato").Value = 0
                        .Fields.Item("Tasso").Value = 1
                        .Fields.Item("Inizio").Value = DataInizio
                    End If

                    sql = "select * from   "

                    ' ValutaIdeale.F_UsaUic chooses which monthly rate table supplies Tasso. Both
                    ' tables are matched by ISO code and by an inizio equal to the first day of
                    ' the month.
                    If ValutaIdeale.F_UsaUic = True Then
                        sql = sql & vbCrLf & " CambiUIC  "
                    Else
                        sql = sql & vbCrLf & " CambiInfoEuro  "
                    End If

                    sql = sql & vbCrLf & " where"
                    sql = sql & vbCrLf & " isoValuta like '" & StringaValuta(rrcd2.Fields.Item("IdValuta").Value)
                    sql = sql & vbCrLf & "' and"
                    sql = sql & vbCrLf & " inizio = " & StringaData(DataInizio)

                    rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd20.EOF Then
                        ' Tasso is replaced only when the source table has a row. An existing row
                        ' otherwise keeps its previous rate.
                        .Fields.Item("Tasso").Value = rrcd20.Fields.Item("Tasso").Value
                    End If
                    rrcd20.Close()
                    ' Fine is set on both new and existing rows, so an existing row's end is reset
                    ' to the last day of its month.
                    .Fields.Item("Fine").Value = DataFine
                    .Update()
                End With

                rrcd10.Close()

                ' Moves to the next month. From DataFine = 31 December, DateSerial(year, 13, 1)
                ' rolls over to 1 January of the following year, and the next DataFine becomes 31
                ' January.
                DataInizio = DateSerial(Year(DataFine), Month(DataFine) + 1, 1)
                DataFine = DateSerial(Year(DataInizio), Month(DataInizio) + 1, 0)

                Passo_attuale = Passo_attuale + Passi
                ' Clamped, because rounding in Passi can push the sum past Maximum and an
                ' out-of-range Value would raise an error.
                If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
                ProgressBar1.Value = Passo_attuale
            Loop


            ' After the monthly rows are written, the latest Fine for this project and currency is
            ' found so that the last month's row can be stretched to a fixed far end date.
            TblInput = "select "
            TblInput = TblInput + " max(fine) as maxFine "
            TblInput = TblInput + " from "
            TblInput = TblInput + " cambi "
            TblInput = TblInput + " where "
            TblInput = TblInput + " idprogetto = " + CStr(Id_Progetto)
            TblInput = TblInput + " and "
            TblInput = TblInput + " idValuta = " & rrcd2.Fields.Item("IdValuta").Value

            rrcd11.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)


            With rrcd11
                If IsNt(rrcd11.Fields.Item("maxfine").Value) = False Then
                    ' Only rows whose Fine equals the maximum are moved. The comparison date is
                    ' written as year-month-day without zero padding and parsed by CONVERT with
                    ' style 102 (yyyy.mm.dd).
                    TblInput = "update  cambi set Fine = "
                    TblInput = TblInput + " CONVERT(DATETIME, '2025-12-31', 102) "
                    TblInput = TblInput + " where "
                    TblInput = TblInput + " idValuta= " & rrcd2.Fields.Item("IdValuta").Value
                    TblInput = TblInput + " and "
                    TblInput = TblInput + " idprogetto=" + CStr(Id_Progetto)
                    TblInput = TblInput + " and "
                    TblInput = TblInput + " fine = "
                    TblInput = TblInput + " CONVERT(DATETIME, '"
                    TblInput = TblInput + CStr(Year(rrcd11.Fields.Item("maxfine").Value))
                    TblInput = TblInput + "-"
                    TblInput = TblInput + CStr(Month(rrcd11.Fields.Item("maxfine").Value))
                    TblInput = TblInput + "-"
                    TblInput = TblInput + CStr(Day(rrcd11.Fields.Item("maxfine").Value))
                    TblInput = TblInput + "', 102) "

                    Call EseguiSqlComm(TblInput)
                End If
            End With


            rrcd11.Close()

            rrcd2.MoveNext()
        Loop

        Call Close_rrcd()
        ProgressBar1.Visible = False
        Exit Sub
' Resume Next continues after the failing statement, so one bad month or currency does not stop
' the others.
errori:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Recomputes period-average rates and applies them for the current project. Any error shows
    ''' its message and jumps to uscita, so a failure ends the whole run after the recordsets are
    ''' closed.
    ''' </summary>
    Private Sub Compute_MediaInforEuro()

        ProgressBar1.Visible = True

        On Error GoTo errori

        ' Runs before the loop, which reads ArrDate(1) to ArrDate(11) as the ends of the first
        ' eleven periods. The twelfth period ends at F_DateEndContab.
        Call CaricaDateReport(Id_Progetto)

        Dim DATAULTIMACONTAB As String
        Dim TASSOCONVERSIONE As Double

        ' This value is spliced directly into SQL as a comparison operand. It decides which cambi
        ' rows are deleted and which PartitaDoppia rows the first update may touch.
        DATAULTIMACONTAB = DataStartElaborazioneCambi()

        ' Removes the project's cambi rows that start after DATAULTIMACONTAB, so rows up to that
        ' point are left untouched.
        sql = "delete from cambi where"
        sql = sql & vbCrLf & " ( idprogetto = " & Id_Progetto
        sql = sql & vbCrLf & ") and inizio >" & DATAULTIMACONTAB

        Call EseguiSqlComm(sql)

        ' There are always twelve periods. Period 1 runs from the start to ArrDate(1), period i
        ' runs from the day after ArrDate(i-1) to ArrDate(i), and period 12 ends at
        ' F_DateEndContab.
        For i = 1 To 12
            sql = "SELECT     "
            ' Averages every CambiInfoEuro rate whose inizio falls in the period. The average is
            ' computed per local currency, matched by ISO code to valuteloco.Descrizione.
            sql = sql & vbCrLf & " AVG(CambiInfoEuro.Tasso) AS TassoInforEuro, "
            sql = sql & vbCrLf & " valuteloco.Descrizione, "
            sql = sql & vbCrLf & " valuteloco.Id"
            sql = sql & vbCrLf & " FROM         "
            sql = sql & vbCrLf & " CambiInfoEuro "
            sql = sql & vbCrLf & " INNER JOIN valuteloco ON CambiInfoEuro.IsoValuta = valuteloco.Descrizione"
            sql = sql & vbCrLf & " INNER JOIN progetti ON progetti.idsede = valuteloco.idsede"

            Select Case i
                Case 1
                    ' The average for the first period starts on the first day of the start month.
                    ' A start of 10 March still includes the rate dated 1 March, while the cambi
                    ' row and the PartitaDoppia filter below use the exact start date.
                    DataComodo = DateSerial(Year(F_DateStartContab(Id_Progetto)), Month(F_DateStartContab(Id_Progetto)), 1)
                    sql = sql & vbCrLf & " where      (CambiInfoEuro.Inizio BETWEEN " & StringaData(DataComodo)
                    sql = sql & vbCrLf & " AND " & StringaData(ArrDate(1))
                    sql = sql & vbCrLf & " )"

                Case Else
                    ' The averaging window starts on the day after ArrDate(i-1). With ArrDate(i-1)
                    ' on 30 June, the window opens on 1 July.
                    sql = sql & vbCrLf & " where      (CambiInfoEuro.Inizio BETWEEN " & StringaData(DateSerial(Year(ArrDate(i - 1)), Month(ArrDate(i - 1)), Day(ArrDate(i - 1)) + 1))
                    sql = sql & vbCrLf & " AND "
                    If i <> 12 Then
                        sql = sql & StringaData(ArrDate(i))
                    Else
                        sql = sql & StringaData(F_DateEndContab(Id_Progetto))
                    End If
                    sql = sql & vbCrLf & " )"
            End Select

            sql = sql & vbCrLf & " GROUP BY  valuteloco.Descrizione, valuteloco.Id"

            rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            Passi = 0
            Passo_attuale = 0

            If Not rrcd20.EOF Then
                rrcd20.MoveLast()
                Passi = rrcd20.RecordCount
                ' Each period refills the bar. With 4 currencies and Maximum 100, every currency
                ' adds 25.
                Passi = Math.Round(ProgressBar1.Maximum / Passi, 6)
                rrcd20.MoveFirst()
            End If

            While Not rrcd20.EOF

                ' Finds an existing cambi row for this period, project, sede and currency, so that
                ' a rerun updates the row instead of adding a duplicate.
                sql = "Select * from cambi"
                Select Case i
                    Case 1
                        sql = sql & vbCrLf & " where      (Inizio BETWEEN " & StringaData(F_DateStartContab(Id_Progetto))
                        sql = sql & vbCrLf & " AND " & StringaData(ArrDate(1))
                        sql = sql & vbCrLf & " )"
                    Case Else

                        sql = sql & vbCrLf & " where      (Inizio BETWEEN " & StringaData(DateSerial(Year(ArrDate(i - 1)), Month(ArrDate(i - 1)), Day(ArrDate(i - 1)) + 1))
                        sql = sql & vbCrLf & " AND "
                        If i <> 12 Then
                            sql = sql & StringaData(ArrDate(i))
                        Else
                            sql = sql & StringaData(F_DateEndContab(Id_Progetto))
                        End If
                        sql = sql & vbCrLf & " )"
                End Select

                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " ( idprogetto = " + CStr(Id_Progetto)
                sql = sql & vbCrLf & ") and ( "
                sql = sql & vbCrLf & " idsede = " + CStr(Sede_progetto(Id_Progetto))

                sql = sql & vbCrLf & ") and ( idValuta=" & rrcd20.Fields.Item("id").Value
                sql = sql & vbCrLf & ") "

                rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rrcd3.EOF = True Then
                    rrcd3.AddNew()
                End If

                rrcd3.Fields.Item("idprogetto").Value = Id_Progetto
                rrcd3.Fields.Item("IdValuta").Value = rrcd20.Fields.Item("id").Value

                rrcd3.Fields.Item("idsede").Value = Sede_progetto(Id_Progetto)

                ' The row's Inizio and Fine repeat the period bounds used in the filter above, so
                ' the next run's lookup finds this same row again.
                Select Case i
                    Case 1
                        rrcd3.Fields.Item("Inizio").Value = F_DateStartContab(Id_Progetto)
                        rrcd3.Fields.Item("Fine").Value = DateSerial(Year(ArrDate(1)), Month(ArrDate(1)), Day(ArrDate(1)))
                    Case Else
                        rrcd3.Fields.Item("Inizio").Value = DateSerial(Year(ArrDate(i - 1)), Month(ArrDate(i - 1)), Day(ArrDate(i - 1)) + 1)
                        If i <> 12 Then
                            rrcd3.Fields.Item("Fine").Value = ArrDate(i)
                        Else
                            rrcd3.Fields.Item("Fine").Value = F_DateEndContab(Id_Progetto)
                        End If
                End Select

                rrcd3.Fields.Item("Tasso").Value = Math.Round(rrcd20.Fields.Item("TassoInforEuro").Value, 6)

                rrcd3.Update()
                rrcd3.Close()

                TASSOCONVERSIONE = Math.Round(rrcd20.Fields.Item("TassoInforEuro").Value, 6)

                ' A null average, or one above the guard value, falls back to a rate of 1, which
                ' leaves converted amounts equal to the originals.
                If TASSOCONVERSIONE > 9999999999.0# Then
                    'sigla della valuta su valute locali inesistente
                    TASSOCONVERSIONE = 1
                End If

                If IsNt(TASSOCONVERSIONE) Then TASSOCONVERSIONE = 1

                ' Scales the rate to integer millionths for the SQL text. A rate of 1.234567
                ' becomes 1234567, and importo*1000000/1234567 equals importo/1.234567, rounded to
                ' 2 decimals.
                TASSOCONVERSIONE = Int(Math.Round(TASSOCONVERSIONE * 1000000, 0))

                sql = " update PartitaDoppia set  "
                sql = sql & vbCrLf & " europrelievi = round(importoprelievi * 1000000/  (" & TASSOCONVERSIONE & "), 2),"
                sql = sql & vbCrLf & " eurodepositi = round(importodepositi * 1000000/  (" & TASSOCONVERSIONE & "), 2)"
                ' The .0 makes SQL Server use decimal division. Without it, int/int would
                ' truncate, for example 1234567/1000000 to 1 instead of 1.2346.
                sql = sql & vbCrLf & ", tassocambio = round(" & TASSOCONVERSIONE & "/1000000.0, 4)"
                sql = sql & vbCrLf & " where "
                ' This update skips rows marked Definito or SezIva and rows with datatransazione
                ' on or before DATAULTIMACONTAB. The second update below has neither restriction.
                sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " (SezIva =0 or SezIva is null) "
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " ( idprogettorendiconto = " + CStr(Id_Progetto)
                sql = sql & vbCrLf & ") and ( "
                Select Case i
                    Case 1
                        ' The date column that places a PartitaDoppia row in a period is
                        ' datafattura when Check2 is checked, otherwise DataReport when Option51
                        ' is checked, and otherwise datatransazione.
                        If Check2.CheckState = CheckState.Checked Then
                            sql = sql & vbCrLf & " datafattura "
                        ElseIf Option51.Checked = True Then
                            sql = sql & vbCrLf & " DataReport "
                        Else
                            sql = sql & vbCrLf & " datatransazione "
                        End If
                        sql = sql & vbCrLf & " BETWEEN " & StringaData(F_DateStartContab(Id_Progetto))
                        sql = sql & vbCrLf & " AND " & StringaData(ArrDate(1))
                    Case Else
                        If Check2.CheckState = CheckState.Checked Then
                            sql = sql & vbCrLf & " datafattura "
                        ElseIf Option51.Checked = True Then
                            sql = sql & vbCrLf & " DataReport "
                        Else
                            sql = sql & vbCrLf & " datatransazione "
                        End If

                        sql = sql & vbCrLf & " between " & StringaData(DateSerial(Year(ArrDate(i - 1)), Month(ArrDate(i - 1)), Day(ArrDate(i - 1)) + 1))
                        sql = sql & vbCrLf & " and "
                        If i = 12 Then
                            sql = sql & StringaData(F_DateEndContab(Id_Progetto))
                        Else

                            sql = sql & StringaData(ArrDate(i))
                        End If
                End Select

                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " ( PartitaDoppia.datatransazione >  " & DATAULTIMACONTAB
                sql = sql & vbCrLf & ")"
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & "(idValuta = " & rrcd20.Fields.Item("id").Value & " )"

                Call EseguiSqlComm(sql)


                ' Withdrawals become the Avere amount and deposits the Dare amount. IsoValuta is
                ' set to Euro on every row of this project and currency in the period, whatever
                ' its Definito or SezIva flags.
                sql = " update PartitaDoppia set  "
                sql = sql & vbCrLf & " Avererendoconto = round(importoprelievi * 1000000/  (" & TASSOCONVERSIONE & "), 2),"
                sql = sql & vbCrLf & " darerendiconto = round(importodepositi * 1000000/  (" & TASSOCONVERSIONE & "), 2)"
                sql = sql & vbCrLf & ", IsoValuta = 'Euro'"
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " ( idprogettorendiconto = " + CStr(Id_Progetto)
                sql = sql & vbCrLf & ") and ( "
                Select Case i
                    Case 1
                        If Check2.CheckState = CheckState.Checked Then
                            sql = sql & vbCrLf & " datafattura "
                        ElseIf Option51.Checked = True Then
                            sql = sql & vbCrLf & " DataReport "
                        Else
                            sql = sql & vbCrLf & " datatransazione "
                        End If
                        sql = sql & vbCrLf & " BETWEEN " & StringaData(F_DateStartContab(Id_Progetto))
                        sql = sql & vbCrLf & " AND " & StringaData(ArrDate(1))
                    Case Else
                        If Check2.CheckState = CheckState.Checked Then
                            sql = sql & vbCrLf & " datafattura "
                        ElseIf Option51.Checked = True Then
                            sql = sql & vbCrLf & " DataReport "
                        Else
                            sql = sql & vbCrLf & " datatransazione "
                        End If

                        sql = sql & vbCrLf & " between " & StringaData(DateSerial(Year(ArrDate(i - 1)), Month(ArrDate(i - 1)), Day(ArrDate(i - 1)) + 1))
                        sql = sql & vbCrLf & " and "
                        If i = 12 Then
                            sql = sql & StringaData(F_DateEndContab(Id_Progetto))
                        Else

                            sql = sql & StringaData(ArrDate(i))
                        End If
                End Select

                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & "(idValuta = " & rrcd20.Fields.Item("id").Value & " )"


                Call EseguiSqlComm(sql)


                ' Clamped so that the accumulated rounded steps never exceed Maximum.
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
                ProgressBar1.Value = Passo_attuale

                rrcd20.MoveNext()
            End While
            rrcd20.Close()

        Next i

        ProgressBar1.Visible = False
' Shared exit for both the normal path and the error path, so the recordsets are always closed
' through Close_rrcd.
uscita:
        Call Close_rrcd()
        Exit Sub
        Resume uscita

' Resuming at uscita abandons the remaining currencies and periods after the first error.
errori:
        MsgBox(Err.Description)
        Resume uscita

    End Sub

    ''' <summary>
    ''' Does nothing when no project is set. On a No answer it restores the cursor and leaves before
    ''' any data changes.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(Id_Progetto) = True Then Exit Sub
        Dim RISULTATO As Integer

        Me.Cursor = Cursors.AppStarting
        RISULTATO = MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo)
        If RISULTATO = vbNo Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' Called before the rates are applied, so PartitaDoppia is prepared first.
        Call AggiornaDataFatturaNull()
        Compute_MediaInforEuro()

        Dim rData_Inizio_Comp As DateTime
        Dim rData_Fine_Comp As DateTime


        rData_Inizio_Comp = F_DataEsercizio()
        ' The check range runs from F_DataEsercizio to 31 December of the fifth following year. A
        ' start in year Y gives an end of 31 December of Y+5.
        rData_Fine_Comp = DateSerial(Year(rData_Inizio_Comp) + 5, 12, 31)

        Dim miDataReport As Boolean
        miDataReport = False
        ' Passes the same date choice that Option51 made for the updates. Check2 is not passed to
        ' ControllaQuadratura.
        If Option51.Checked = True Then
            miDataReport = True
        End If


        Call ControllaQuadratura(rData_Inizio_Comp, rData_Fine_Comp, 0, Id_Progetto, 0, miDataReport, 0, 0)
        ProgressBar1.Visible = False

        Call Close_rrcd()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        Me.Close()
    End Sub

    Private Sub Cambi_ApplicaMediaInforEuro_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call Back_Form()
    End Sub

    ''' <summary>
    ''' Committing a choice makes it the current project and moves focus to the apply button.
    ''' </summary>
    Private Sub DcProgettoL1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgettoL1.SelectionChangeCommitted
        If DcProgettoL1.SelectedValue Is Nothing Then Exit Sub
        Id_Progetto = DcProgettoL1.SelectedValue
        DcProgettoL1.Text = DcProgettoL1.GetItemText(DcProgettoL1.SelectedItem)
        Command1.Focus()
    End Sub

    Private Sub DcProgettoL1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL1.Enter

        ' The selected text is replaced with the stored title of the current project, with 0 used
        ' when no project is set, so typing overwrites it.
        If IsNt(Id_Progetto) = True Then Id_Progetto = 0

        With DcProgettoL1
            .Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
            .Select(0, Len(DcProgettoL1.Text))
        End With
    End Sub

    Private Sub DcProgettoL1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL1.KeyPress
        ' Character codes 13 and 9 are Enter and Tab. Marking them handled stops the combo from
        ' processing the key, and focus jumps to the apply button instead.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            Command1.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Fills the project combo with ids and short titles ordered by title, then shows the current
    ''' project's title. Errors from the title lookup are ignored so the form still opens.
    ''' </summary>
    Private Sub CaricaDcProgettiL()
        If IsNt(Id_Progetto) Then Id_Progetto = 0

        sql = "Select id,titolobreve from progetti order by titolobreve"
        CaricaCB(DcProgettoL1, sql, "TitoloBreve", "id")

        On Error Resume Next
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

    End Sub

    Private Sub Cambi_ApplicaMediaInforEuro_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Call TraduciFormCambi_ApplicaMediaInforEuro()

        Call CaricaDcProgettiL()

        ' The title is set again after the combo is filled, in case filling it changed the text.
        If IsNt(Id_Progetto) = False Then
            DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        End If


    End Sub

    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        ' Runs only when the box becomes checked, which prepares datafattura before it is used as
        ' the period date column.
        If Check2.CheckState = CheckState.Checked Then Call E_UpdateDataFattura()
    End Sub

    Private Sub Option50_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option50.CheckedChanged
        ' Clearing the other option keeps at most one selected. The computation in this file reads
        ' only Option51, so Option50 counts as neither being selected.
        If eventSender.Checked Then
            If Option50.Checked = True Then Option51.Checked = False
        End If
    End Sub

    Private Sub Option51_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option51.CheckedChanged
        If eventSender.Checked Then
            If Option51.Checked = True Then Option50.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Sets control captions by the client language code. Any unlisted code falls back to Italian,
    ''' and On Error Resume Next skips any caption that cannot be set.
    ''' </summary>
    Private Sub TraduciFormCambi_ApplicaMediaInforEuro()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Project"
                Label23.Text = "Use Doc. Date"
                Label25.Text = "Convert to € - Average InforEuro"
                Option50.Text = "Use Summary Date"
                Option51.Text = "Use Report Date"
            Case "ES"
                Label1.Text = "Proyecto"
                Label23.Text = "Utilice Documento Fecha"
                Label25.Text = "Convertir a € - Media InforEuro"
                Option50.Text = "Uso Fecha Balance"
                Option51.Text = "Usar Fecha de informe"
            Case "PO"
                Label1.Text = "Projeto"
                Label23.Text = "Use Document Data"
                Label25.Text = "Converter para € - Média InforEuro"
                Option50.Text = "Use Data Balanço"
                Option51.Text = "Use data relatório"
            Case "FR"
                Label1.Text = "Projet"
                Label23.Text = "Utilisez Document Date"
                Label25.Text = "Convertir en € - Moyenne InforEuro"
                Option50.Text = "Utiliser la date Bilan"
                Option51.Text = "Utilisation date de Rapport"
            Case Else
                Label1.Text = "Progetto"
                Label23.Text = "Usa Data Documento"
                Label25.Text = "Converti in € - Media InforEuro"
                Option50.Text = "Usa Data Bilancio"
                Option51.Text = "Usa Data Report"
        End Select

    End Sub

End Class
