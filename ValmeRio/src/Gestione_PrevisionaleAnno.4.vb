' AggiornaTassi rewrites the tasso column across previsionaleanno, progettidettaglioattività,
' ProventiPartners, ProgettiTransfers and personale, working through four passes over the shared
' recordset rrcd1. The first pass sets every missing or zero rate to 1. The next passes then go
' through the currency/year groups of previsionaleanno: first using F_TassoMedioInforEuro at year
' end, then using F_CambioMaxDataInforEuro for groups still at 1. A third pass does the same over
' the activity years, and a last pass writes each project's budget rate for its report currency.
' Later passes overwrite rows already written by earlier ones, so the order of the passes decides
' the final rate. Every pass drives the same ProgressBar1, and every error goes to one handler
' that reports it and resumes.
Imports ADODB
Partial Class Gestione_PrevisionaleAnno
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Each rate is written in two statements: first as an integer scaled by a million, then
    ''' divided back. The stored value is therefore the looked-up rate truncated to six decimals.
    ''' </summary>
    Private Sub AggiornaTassi()
        ' Holds the project's currency id in the last pass, where F_ValutaReport returns it and it
        ' filters each update.
        Dim riga1#
        ' Progress increment per record: ProgressBar1.Maximum divided by the number of records in
        ' the current pass.
        Dim passo#
        Dim perc#
        ' Scaled integer rate. For example, a looked-up rate of 1.2345678 gives Int(1234567.8) =
        ' 1234567, which the follow-up division stores as 1.234567.
        Dim tass As Long
        Dim tfield As Field
        Dim tfieldValuta As Field
        Dim idv$
        ' Kept as Object because it holds a year-end date in the first and third passes, a bare
        ' year in the second, and a project id in the last.
        Dim ada As Object
        ' Rate returned by the lookup functions before scaling. If a lookup raises an error,
        ' Resume Next skips the assignment, so the previous record's rate is reused.
        Dim tsk#

        ' From here on, any failing query, update or rate lookup is reported by the handler
        ' and the next line runs.
        On Error GoTo errore
        ' Giving every row a rate of at least 1 also sets up the marker that the second pass
        ' searches previsionaleanno for (tasso = 1).
        sql = "update progettidettaglioattività set tasso = 1 where tasso is null or tasso =0"

        EseguiSqlComm(sql)

        sql = "update PrevisionaleAnno set tasso = 1 where tasso is null or tasso =0"

        EseguiSqlComm(sql)

        sql = "update Proventipartners set tasso = 1 where tasso is null or tasso =0"

        EseguiSqlComm(sql)

        sql = "update ProgettiTransfers set tasso = 1 where tasso is null or tasso =0"

        EseguiSqlComm(sql)

        With rrcd1
            ' Grouping yields one row per currency/year pair, limited to currency ids above 1001,
            ' so each pair is looked up once.
            sql = "select idValuta,anno from previsionaleanno where idValuta > 1001"
            ' When IsNt(Id_Progetto) is false, every statement in this pass is narrowed to that
            ' project: via idproposta in previsionaleanno and the activity table, and via
            ' idprogetto in the partner, transfer and personnel tables.
            If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto
            sql += vbCrLf & " group by idValuta,anno"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                ' Moving to the last record makes the keyset cursor's RecordCount complete before
                ' the step is computed; MoveFirst then returns to the start for the loop. On an
                ' empty result this block is skipped and passo keeps any earlier value.
                .MoveLast()

                'Dimensiono un passo in funzione del numero di record
                passo = ProgressBar1.Maximum / .RecordCount

                .MoveFirst()

                perc = 0

                ProgressBar1.Visible = True
            End If

            '===========================
            Do Until .EOF

                ' The IdValuta field is read, the rate is looked up, and the same value is
                ' assigned back to the field, so the row's content is unchanged.
                tfield = .Fields("IdValuta")
                idv = tfield.Value
                ' The lookup date is the 31st of December of the group's year.
                ada = DateSerial(.Fields("Anno").Value, 12, 31)
                tsk = F_TassoMedioInforEuro(idv, ada)
                tfield.Value = idv
                '====================================================
                tass = Int(tsk * 1000000)

                ' Each target table matches the year differently: anno here, then year(startdate),
                ' year(iddata), year(DataInizio) and year(datastart) in the following statements.
                sql = "update previsionaleanno set tasso = " & tass & "  where anno = " & .Fields("Anno").Value & _
                                        " and idValuta = " & .Fields("IdValuta").Value
                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto
                EseguiSqlComm(sql)

                ' Between the scaled update and this division the rows hold the rate a million
                ' times too large. If this statement fails they stay that way, because the handler
                ' only reports the error and carries on.
                sql = "update previsionaleanno set tasso =  Tasso /1000000  where anno = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto


                EseguiSqlComm(sql)

                '=================================================
                sql = "update progettidettaglioattività set tasso = " & tass & " where year(startdate) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value
                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto

                EseguiSqlComm(sql)
                '====================================================


                sql = "update progettidettaglioattività set tasso = Tasso  /1000000 where year(startdate) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto

                EseguiSqlComm(sql)
                '====================================================
                'Proventi Partners
                sql = "update ProventiPartners set tasso = " & tass & " where year(iddata) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value
                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto

                EseguiSqlComm(sql)
                '====================================================


                sql = "update ProventiPartners set tasso = Tasso  /1000000 where year(iddata) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto

                EseguiSqlComm(sql)
                '====================================================


                sql = "update ProgettiTransfers set tasso = " & tass & " where year(DataInizio) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value
                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto


                EseguiSqlComm(sql)
                '====================================================


                sql = "update ProgettiTransfers set tasso = Tasso  /1000000 where year(DataInizio) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto


                EseguiSqlComm(sql)
                '====================================================


                sql = "update personale set tasso = " & tass & " where year(datastart) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value
                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto


                EseguiSqlComm(sql)
                '====================================================


                sql = "update personale set tasso = Tasso  /1000000 where year(datastart) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value


                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto


                EseguiSqlComm(sql)

                '====================================================
                'Gestione ProgressBar1

                If perc + passo > ProgressBar1.Maximum Then perc = 0

                perc += passo

                ProgressBar1.Value = perc
                .MoveNext()
            Loop


            'Caso alternativo : tasso in anni successivi a quello di progetto
            .Close()

            ' This query is not narrowed to Id_Progetto, so it picks up still-at-1 groups from
            ' every project. The updates inside the loop are still narrowed when a project is set.
            .Open("select idValuta,anno from previsionaleanno where idValuta > 1001 and tasso = 1 group by idValuta,anno", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                .MoveLast()

                'Dimensiono un passo in funzione del numero di record
                passo = ProgressBar1.Maximum / .RecordCount

                .MoveFirst()

                perc = 0

                ProgressBar1.Visible = True
            End If


            '===========================
            Do Until .EOF
                tfield = .Fields("Anno")
                ada = tfield.Value
                tfieldValuta = .Fields("IdValuta")
                idv = tfieldValuta.Value
                ' Unlike the first pass, this lookup receives the year itself, not a year-end
                ' date, together with 0 and the currency id.
                tsk = F_CambioMaxDataInforEuro(0, ada, idv)
                ' Both fields are assigned the values just read from them, so the row is not
                ' changed.
                tfieldValuta.Value = idv
                tfield.Value = ada

                '====================================================
                tass = Int(tsk * 1000000)
                ' Same two-step write as the first pass, over the same five tables and year
                ' columns, so rows left at 1 receive the rate from this second lookup.
                sql = "update previsionaleanno set tasso = " & tass & "  where anno = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto


                EseguiSqlComm(sql)

                sql = "update previsionaleanno set tasso =  Tasso /1000000  where anno = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto

                EseguiSqlComm(sql)


                sql = "update progettidettaglioattività set tasso = " & tass & " where year(startdate) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value
                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto


                EseguiSqlComm(sql)
                '====================================================


                sql = "update progettidettaglioattività set tasso = Tasso  /1000000 where year(startdate) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto


                EseguiSqlComm(sql)
                '====================================================
                'Proventi Partners
                sql = "update ProventiPartners set tasso = " & tass & " where year(iddata) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto

                EseguiSqlComm(sql)
                '====================================================


                sql = "update ProventiPartners set tasso = Tasso  /1000000 where year(iddata) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto

                EseguiSqlComm(sql)
                '====================================================


                sql = "update ProgettiTransfers set tasso = " & tass & " where year(DataInizio) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto

                EseguiSqlComm(sql)
                '====================================================


                sql = "update ProgettiTransfers set tasso = Tasso  /1000000 where year(DataInizio) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto

                EseguiSqlComm(sql)
                '====================================================


                sql = "update personale set tasso = " & tass & " where year(datastart) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value
                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto

                EseguiSqlComm(sql)
                '====================================================


                sql = "update personale set tasso = Tasso  /1000000 where year(datastart) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto

                EseguiSqlComm(sql)


                '====================================================
                'Gestione ProgressBar1

                If perc + passo > ProgressBar1.Maximum Then perc = 0

                perc += passo

                ' ProgressBar1.Value is an integer property, so a fractional perc such as 12.5 is
                ' converted when assigned.
                ProgressBar1.Value = perc
                .MoveNext()
            Loop

            .Close()

        End With


        With rrcd1

            ' The third pass is driven by the currency/year pairs found in the activity table's
            ' start dates, not by previsionaleanno, and its select is not narrowed to Id_Progetto.
            sql = "select idValuta,year(startdate) as anno from progettidettaglioattività where idValuta > 1001 group by idValuta,year(startdate)"

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            If .EOF = False Then
                .MoveLast()

                'Dimensiono un passo in funzione del numero di record
                passo = ProgressBar1.Maximum / .RecordCount

                .MoveFirst()

                perc = 0

                ProgressBar1.Visible = True
            End If


            '===========================
            Do Until .EOF

                tfield = .Fields("IdValuta")
                idv = tfield.Value
                ' Same year-end lookup as the first pass. Pairs present in both tables are
                ' rewritten with the same rate; pairs only in the activity table get their rate
                ' here.
                ada = DateSerial(.Fields("Anno").Value, 12, 31)
                tsk = F_TassoMedioInforEuro(idv, ada)
                tfield.Value = idv
                '====================================================
                tass = Int(tsk * 1000000)

                ' This pass updates previsionaleanno, progettidettaglioattività and
                ' ProventiPartners only. ProgettiTransfers and personale keep the values from the
                ' earlier passes.
                sql = "update previsionaleanno set tasso = " & tass & "  where anno = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto

                EseguiSqlComm(sql)

                sql = "update previsionaleanno set tasso =  Tasso /1000000  where anno = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto


                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto

                EseguiSqlComm(sql)
                '=================================================
                sql = "update progettidettaglioattività set tasso = " & tass & " where year(startdate) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto

                EseguiSqlComm(sql)
                '====================================================


                sql = "update progettidettaglioattività set tasso = Tasso  /1000000 where year(startdate) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value


                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idproposta = " & Id_Progetto

                EseguiSqlComm(sql)
                '====================================================
                'Proventi Partners
                On Error GoTo errore
                ' Partner rows are matched on the year of iddata and filtered by idprogetto rather
                ' than idproposta.
                sql = "update ProventiPartners set tasso = " & tass & " where year(iddata) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value


                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto


                EseguiSqlComm(sql)
                '====================================================


                sql = "update ProventiPartners set tasso = Tasso  /1000000 where year(iddata) = " & .Fields("Anno").Value & _
                " and idValuta = " & .Fields("IdValuta").Value

                If Not IsNt(Id_Progetto) Then sql += vbCrLf & " and idprogetto = " & Id_Progetto

                EseguiSqlComm(sql)

                '====================================================
                'Gestione ProgressBar1

                If perc + passo > ProgressBar1.Maximum Then perc = 0

                perc += passo

                ProgressBar1.Value = perc
                .MoveNext()
            Loop

            .Close()

        End With


        With rrcd1


            ' The last pass covers every project, whatever Id_Progetto holds. Because it runs
            ' after the year-based passes, its budget rate wins for rows in the project's report
            ' currency.
            .Open("select * from progetti", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            If .EOF = False Then
                .MoveLast()

                'Dimensiono un passo in funzione del numero di record
                passo = ProgressBar1.Maximum / .RecordCount

                .MoveFirst()

                perc = 0

                ProgressBar1.Visible = True
            End If


            '===========================
            Do Until .EOF

                tfield = .Fields("id")
                ada = tfield.Value
                ' F_ValutaReport's result, taken from the project id, selects which currency's
                ' rows receive the budget rate. Rows of other currencies keep their year-based
                ' rate.
                riga1 = F_ValutaReport(ada)
                tfield.Value = ada
                '====================================================


                tass = Int(F_TassoBudget(.Fields("id").Value) * 1000000)

                ' When IsNt(tass) is true, 100 is written, and the division that follows turns it
                ' into 0.0001.
                If IsNt(tass) Then tass = 100

                '====================================================
                sql = "update previsionaleanno set tasso = " & tass & "  where idproposta = " & .Fields("id").Value & _
                " and idValuta = " & riga1

                EseguiSqlComm(sql)

                sql = "update previsionaleanno set tasso =  Tasso /1000000  where idproposta = " & .Fields("id").Value & _
                " and idValuta = " & riga1

                EseguiSqlComm(sql)
                '=================================================
                sql = "update progettidettaglioattività set tasso = " & tass & "  where idproposta = " & .Fields("id").Value & _
                " and idValuta = " & riga1

                EseguiSqlComm(sql)
                '====================================================


                sql = "update progettidettaglioattività set tasso =Tasso /1000000  where idproposta = " & .Fields("id").Value & _
                " and idValuta = " & riga1

                EseguiSqlComm(sql)
                '====================================================
                'Proventi Partners
                sql = "update ProventiPartners set tasso = " & tass & "  where idprogetto = " & .Fields("id").Value & _
                " and idValuta = " & riga1

                EseguiSqlComm(sql)
                '====================================================


                sql = "update ProventiPartners set tasso =Tasso /1000000  where idprogetto = " & .Fields("id").Value & _
                " and idValuta = " & riga1

                EseguiSqlComm(sql)


                '====================================================
                'Gestione ProgressBar1

                If perc + passo > ProgressBar1.Maximum Then perc = 0

                perc += passo

                ProgressBar1.Value = perc

                .MoveNext()

            Loop

            .Close()

        End With

        ' Hidden only after all four passes. If an error occurs, Resume Next still reaches this
        ' line.
        ProgressBar1.Visible = False


        ' Stops the normal path from falling into the handler below.
        Exit Sub
errore:
        ' Only the message is shown. No statement is rolled back, so the updates already run stay
        ' in the database.
        MsgBox(Err.Description)
        ' Execution goes on with the statement after the one that failed. If a recordset Open
        ' fails, its loop and Close still run against that recordset.
        Resume Next
    End Sub

End Class
