' Builds and runs six aggregate SQL queries over a ledger table through an ADODB connection, and
' shows three balances on the form: local amounts, euro amounts and the "rendiconto" amounts. Each
' balance is the sum of two queries. One query covers accounts whose idmastro or idmacro is 2, 3
' or above 4, and takes a cumulative date range that starts at C_DataEsercizio. The other covers
' values 1 and 4, and honours DataInizio. Every query is assembled the same way from the form's
' checkboxes, F_Filtra and the date boxes. All of them share the fields sql and rrcd0, the
' connection cn and one error label.
Imports ADODB

Partial Friend Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Fills SaldoV, SaldoE and SaldoR. For each label it runs two SUM queries and adds their
    ''' results. Every query text is built into the shared sql field. After F_Filtra has added its
    ''' text, the code checks for the word "where" and either opens a WHERE or continues with AND.
    ''' Each query then opens rrcd0, reads the single aggregate value and closes it again, so the
    ''' same recordset can be reused by the next query.
    ''' </summary>
    Private Sub Calcola_totali()
        ' Ld is the running local-currency total, LA the euro total and R the rendiconto total.
        ' Each starts at zero, so a query that returns NULL adds nothing.
        Dim Ld As Double
        Dim LA As Double
        Dim R As Double
        ' The labels are blanked to zero before any query runs. FormatNumber keeps two decimals,
        ' and TriState.False as the third argument drops the leading zero for values below one.
        SaldoV.Text = FormatNumber(0, 2, TriState.False)

        SaldoE.Text = FormatNumber(0, 2, TriState.False)
        SaldoR.Text = FormatNumber(0, 2, TriState.False)
        Ld = 0 : LA = 0 : R = 0

        ' First local query: the net of deposits minus withdrawals for the account groups outside
        ' 1 and 4.
        sql = "Select "
        sql = sql & vbCrLf & "  sum(ImportoDepositi-ImportoPrelievi) as LocaleDare "
        sql = sql & vbCrLf & "  from "
        ' The ledger source depends on the checkboxes. CheckBox5 selects PN_LocoExtra and wins if
        ' CheckBox6 is also ticked. CheckBox6 selects PN_HQExtra. Otherwise the table named by
        ' NomeContabilità is used. Each choice is aliased P and left-joined to Contatti as CC.
        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_LocoExtra P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
        ElseIf CheckBox6.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_HQExtra P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
        Else
            sql = sql & NomeContabilità & "  P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

        End If
        ' Check15 decides what C is. When ticked, C is the conti table joined by Idconto and
        ' filtered on idmastro. Otherwise C is Gruppicoge joined by IdGruppo and filtered on
        ' idmacro. The same checkbox picks the filter column further down, so the join and the
        ' filter always match.
        If Check15.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        Else
            sql = sql & vbCrLf & " LEFT JOIN Gruppicoge AS C ON P.IdGruppo = C.idGruppo "
        End If
        ' F_Filtra adds the user's other filters. Its text may or may not contain a WHERE, which
        ' is why every clause after it checks for one first.
        sql = sql & F_Filtra()

        ' If the text so far contains "where", the clause is joined with " and ". If not, " where
        ' " is added and the GoTo skips the "and". For example, an empty F_Filtra produces "where
        ' (C.idmastro between 2 and 3 or C.idmastro>4)". A filter "where x=1" produces "where x=1
        ' and (C.idmastro ...)". Rows whose left join finds no C row have a NULL idmastro, so they
        ' fail this test and also the 1/4 test in the second query.
        If Check15.CheckState = CheckState.Checked Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo asi
            End If
            sql = sql & vbCrLf & " and "
asi:
            sql = sql & vbCrLf & "  (C.idmastro between 2 and 3 or C.idmastro>4) "
        Else
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo adi
            End If
            sql = sql & vbCrLf & " and "
adi:
            sql = sql & vbCrLf & "  (C.idmacro between 2 and 3 or C.idmacro>4)  "
        End If

        ' For this account range the date window is always cumulative. With DataFine set, it runs
        ' from C_DataEsercizio up to DataFine and ignores DataInizio. With DataFine empty, the
        ' rows must fall after the value built by MaggioreStringaData(C_DataEsercizio). Check2
        ' chooses datatransazione or DataReport as the date compared.
        If Not IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo uud
            End If
            sql = sql & vbCrLf & " and ("
uud:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(C_DataEsercizio) & ""
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text) & ""
            sql = sql & " )"
        ElseIf IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo adu
            End If
            sql = sql & vbCrLf & " and ("
adu:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(C_DataEsercizio)
            sql = sql & " )"
        Else
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo adu1
            End If
            sql = sql & vbCrLf & " and ("
adu1:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(C_DataEsercizio)
            sql = sql & " )"
        End If

        ' This site filter applies only to PN_LocoExtra, and only when C_SedeCompetenza is set and
        ' Escluso is True. It keeps rows of this site whose idsedeamm is not 1, plus rows
        ' administered by this site. It can start with " and " safely because the account-range
        ' clause above has already added a WHERE.
        If CheckBox5.CheckState = CheckState.Checked Then
            If Not IsNt(C_SedeCompetenza) And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeCompetenza & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeCompetenza & ")"
                sql = sql & vbCrLf & "   )"
            End If
        End If
        ' Rows with either amount NULL are left out, so a NULL cannot pass into a row's difference
        ' inside the SUM.
        sql = sql & vbCrLf & "  and not importodepositi is null and not importoprelievi is null"
        ' From here on, any runtime error jumps to the errore label. That handler reports the
        ' error and then continues with the next statement.
        On Error GoTo errore
        ' The query returns a single aggregate row whose one column is LocaleDare.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' SUM yields NULL when no row matches. The IsNt check leaves Ld at zero in that case
        ' instead of assigning a NULL.
        If IsNt(rrcd0("LocaleDare").Value) = False Then Ld = rrcd0("LocaleDare").Value
        ' The recordset is closed so that the next Open on the same rrcd0 object can run.
        rrcd0.Close()

        sql = ""

        ' Second local query: the same net amount for account groups 1 and 4. Its date rules below
        ' differ from the first query's.
        sql = "Select "
        sql = sql & vbCrLf & "  sum(ImportoDepositi-ImportoPrelievi) as LocaleDare "
        sql = sql & vbCrLf & "  from "
        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_LocoExtra P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
        ElseIf CheckBox6.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_HQExtra P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
        Else
            sql = sql & NomeContabilità & "  P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

        End If
        If Check15.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        Else
            sql = sql & vbCrLf & " LEFT JOIN Gruppicoge AS C ON P.IdGruppo = C.idGruppo "
        End If
        sql = sql & F_Filtra()

        ' This is the complementary account test. For whole-number ids of 1 and above, each id
        ' falls in exactly one of the two queries.
        If Check15.CheckState = CheckState.Checked Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo mst
            End If
            sql = sql & vbCrLf & " and "
mst:
            sql = sql & vbCrLf & "  (C.idmastro = 1 or C.idmastro=4) "
        Else
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo msu
            End If
            sql = sql & vbCrLf & " and "
msu:
            sql = sql & vbCrLf & "  (C.idmacro =1 or C.idmacro=4)  "
        End If
        ' There are four date cases. With only DataFine set, the range runs from C_DataEsercizio
        ' to DataFine, as in the first query. With both dates set, the range runs from DataInizio
        ' to DataFine. With neither set, no date clause is added. With only DataInizio set, the
        ' rows must fall after the MaggioreStringaData value. For example, with DataInizio and
        ' DataFine both filled, this query counts only that period, while the first query still
        ' counts from C_DataEsercizio.
        If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo rre
            End If
            sql = sql & vbCrLf & " and ("
rre:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(C_DataEsercizio) & ""
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text) & ""
            sql = sql & " )"
        ElseIf Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo prr
            End If
            sql = sql & vbCrLf & " and ("
prr:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(DataInizio.Text) & ""
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text) & ""
            sql = sql & " )"
        ElseIf IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then
        Else
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo arr
            End If
            sql = sql & vbCrLf & " and ("
arr:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(C_DataEsercizio)
            sql = sql & " )"
        End If
        ' This site filter is the same as the one in the first query, so both halves of the
        ' balance cover the same site rows.
        If CheckBox5.CheckState = CheckState.Checked Then
            If Not IsNt(C_SedeCompetenza) And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeCompetenza & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeCompetenza & ")"
                sql = sql & vbCrLf & "   )"
            End If
        End If
        sql = sql & vbCrLf & "  and not importodepositi is null and not importoprelievi is null"
        On Error GoTo errore
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The result is added to the first query's value. For example, 1200.50 from the first
        ' query and -200.25 from this one give Ld = 1000.25.
        If IsNt(rrcd0("LocaleDare").Value) = False Then Ld = Ld + rrcd0("LocaleDare").Value
        rrcd0.Close()
        ' SaldoV shows the combined local balance.
        SaldoV.Text = FormatNumber(Ld, 2, TriState.False)

        sql = ""

        ' The euro balance repeats the local pair of queries, but sums EuroDepositi minus
        ' Europrelievi into the EuroDare column.
        sql = "Select "
        sql = sql & vbCrLf & "  sum(EuroDepositi-Europrelievi)  as EuroDare "
        sql = sql & vbCrLf & "  from "
        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_LocoExtra P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
        ElseIf CheckBox6.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_HQExtra P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
        Else
            sql = sql & NomeContabilità & "  P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

        End If
        If Check15.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        Else
            sql = sql & vbCrLf & " LEFT JOIN Gruppicoge AS C ON P.IdGruppo = C.idGruppo "
        End If
        sql = sql & F_Filtra()

        If Check15.CheckState = CheckState.Checked Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo eas
            End If
            sql = sql & vbCrLf & " and "
eas:
            sql = sql & vbCrLf & "  (C.idmastro between 2 and 3 or C.idmastro>4) "
        Else
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo eai
            End If
            sql = sql & vbCrLf & " and "
eai:
            sql = sql & vbCrLf & "  (C.idmacro between 2 and 3 or C.idmacro>4)  "
        End If
        ' These date rules are the same as the first local query: cumulative from C_DataEsercizio
        ' to DataFine, or after the MaggioreStringaData value when DataFine is empty.
        If Not IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo era
            End If
            sql = sql & vbCrLf & " and ("
era:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(C_DataEsercizio) & ""
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text) & ""
            sql = sql & " )"
        ElseIf IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo era1
            End If
            sql = sql & vbCrLf & " and ("
era1:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(C_DataEsercizio)
            sql = sql & " )"
        Else
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo era2
            End If
            sql = sql & vbCrLf & " and ("
era2:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(C_DataEsercizio)
            sql = sql & " )"
        End If

        If CheckBox5.CheckState = CheckState.Checked Then
            If Not IsNt(C_SedeCompetenza) And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeCompetenza & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeCompetenza & ")"
                sql = sql & vbCrLf & "   )"
            End If
        End If
        ' Rows with a NULL euro amount are excluded, in the same way as the local amounts.
        sql = sql & vbCrLf & "  and not Eurodepositi is null and not Europrelievi is null"
        On Error GoTo errore
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The IsNt check keeps LA at zero when no rows match.
        If IsNt(rrcd0("EuroDare").Value) = False Then LA = rrcd0("EuroDare").Value
        rrcd0.Close()

        sql = ""

        ' Second euro query: account groups 1 and 4, with the DataInizio-aware date rules of the
        ' second local query.
        sql = "Select "
        sql = sql & vbCrLf & "  sum(EuroDepositi-Europrelievi)  as EuroDare "
        sql = sql & vbCrLf & "  from "
        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_LocoExtra P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
        ElseIf CheckBox6.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_HQExtra P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
        Else
            sql = sql & NomeContabilità & "  P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

        End If
        If Check15.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        Else
            sql = sql & vbCrLf & " LEFT JOIN Gruppicoge AS C ON P.IdGruppo = C.idGruppo "
        End If
        sql = sql & F_Filtra()

        If Check15.CheckState = CheckState.Checked Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo aeu
            End If
            sql = sql & vbCrLf & " and "
aeu:
            sql = sql & vbCrLf & "  (C.idmastro = 1 or C.idmastro=4) "
        Else
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo aiu
            End If
            sql = sql & vbCrLf & " and "
aiu:
            sql = sql & vbCrLf & "  (C.idmacro =1 or C.idmacro=4)  "
        End If
        ' The four date cases match the second local query. The first two branches here add the
        ' range without surrounding parentheses. Because every clause is joined by AND, the rows
        ' selected are the same.
        If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo aru
            End If
            sql = sql & vbCrLf & " and "
aru:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(C_DataEsercizio) & ""
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text) & ""

        ElseIf Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo avu
            End If
            sql = sql & vbCrLf & " and "
avu:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(DataInizio.Text) & ""
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text) & ""
        ElseIf IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then
        Else

            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo aeu1
            End If
            sql = sql & vbCrLf & " and ("

aeu1:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(C_DataEsercizio)
            sql = sql & " )"
        End If
        If CheckBox5.CheckState = CheckState.Checked Then
            If Not IsNt(C_SedeCompetenza) And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeCompetenza & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeCompetenza & ")"
                sql = sql & vbCrLf & "   )"
            End If
        End If
        sql = sql & vbCrLf & "  and not Eurodepositi is null and not Europrelievi is null"
        On Error GoTo errore
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The result is added to the first euro query's value before display.
        If IsNt(rrcd0("EuroDare").Value) = False Then LA = LA + rrcd0("EuroDare").Value
        rrcd0.Close()
        ' SaldoE shows the combined euro balance.
        SaldoE.Text = FormatNumber(LA, 2, TriState.False)

        'RENDICONTO
        sql = ""

        ' The rendiconto balance repeats the same two-query pattern, summing DareRendiconto minus
        ' AvereRendiconto as RDare.
        sql = "Select "
        sql = sql & vbCrLf & "  sum(DareRendiconto-AvereRendiconto)  as RDare"
        sql = sql & vbCrLf & "  from "
        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_LocoExtra P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
        ElseIf CheckBox6.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_HQExtra P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
        Else
            sql = sql & NomeContabilità & "  P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

        End If
        If Check15.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        Else
            sql = sql & vbCrLf & " LEFT JOIN Gruppicoge AS C ON P.IdGruppo = C.idGruppo "
        End If
        sql = sql & F_Filtra()

        If Check15.CheckState = CheckState.Checked Then
            If InStr(1, sql, "where") <> 0 Then

            Else
                sql = sql & vbCrLf & " where "
                GoTo mar
            End If
            sql = sql & vbCrLf & " and "
mar:
            sql = sql & vbCrLf & "  (C.idmastro between 2 and 3 or C.idmastro>4) "
        Else
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo mau
            End If
            sql = sql & vbCrLf & " and "
mau:
            sql = sql & vbCrLf & "  (C.idmacro between 2 and 3 or C.idmacro>4)  "
        End If
        ' These date rules are the same as the first local query, so this half ignores DataInizio.
        If Not IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then

            Else
                sql = sql & vbCrLf & " where ("
                GoTo mas
            End If
            sql = sql & vbCrLf & " and ("
mas:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(C_DataEsercizio) & ""
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text) & ""
            sql = sql & " )"
        ElseIf IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo mas1
            End If
            sql = sql & vbCrLf & " and ("
mas1:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(C_DataEsercizio)
            sql = sql & " )"
        Else
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo mas2
            End If
            sql = sql & vbCrLf & " and ("
mas2:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(C_DataEsercizio)
            sql = sql & " )"
        End If

        If CheckBox5.CheckState = CheckState.Checked Then
            If Not IsNt(C_SedeCompetenza) And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeCompetenza & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeCompetenza & ")"
                sql = sql & vbCrLf & "   )"
            End If
        End If
        ' Rows with a NULL debit or credit rendiconto value are excluded before summing.
        sql = sql & vbCrLf & "  and not DareRendiconto is null and not AvereRendiconto is null"
        On Error GoTo errore
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The IsNt check leaves R at zero when the SUM is NULL.
        If IsNt(rrcd0("RDare").Value) = False Then R = rrcd0("RDare").Value
        rrcd0.Close()

        sql = ""

        ' Second rendiconto query: account groups 1 and 4, with the DataInizio-aware date rules.
        sql = "Select "
        sql = sql & vbCrLf & "  sum(DareRendiconto-AvereRendiconto)  as RDare"
        sql = sql & vbCrLf & "  from "
        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_LocoExtra P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
        ElseIf CheckBox6.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_HQExtra P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
        Else
            sql = sql & NomeContabilità & "  P Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

        End If
        If Check15.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        Else
            sql = sql & vbCrLf & " LEFT JOIN Gruppicoge AS C ON P.IdGruppo = C.idGruppo "
        End If
        sql = sql & F_Filtra()

        If Check15.CheckState = CheckState.Checked Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo per
            End If
            sql = sql & vbCrLf & " and "
per:
            sql = sql & vbCrLf & "  (C.idmastro = 1 or C.idmastro=4) "
        Else
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo peu
            End If
            sql = sql & vbCrLf & " and "
peu:
            sql = sql & vbCrLf & "  (C.idmacro =1 or C.idmacro=4)  "
        End If
        ' These are the same four date cases as the other 1/4 queries. Both boxes empty means no
        ' date clause.
        If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo par
            End If
            sql = sql & vbCrLf & " and ("
par:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(C_DataEsercizio) & ""

            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text) & ""
            sql = sql & " )"
        ElseIf Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo aur
            End If
            sql = sql & vbCrLf & " and ("
aur:

            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(DataInizio.Text) & ""
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text) & ""
            sql = sql & " )"
        ElseIf IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then
        Else
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where ("
                GoTo aer
            End If
            sql = sql & vbCrLf & " and ("
aer:
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(C_DataEsercizio)
            sql = sql & " )"
        End If
        If CheckBox5.CheckState = CheckState.Checked Then
            If Not IsNt(C_SedeCompetenza) And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeCompetenza & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeCompetenza & ")"
                sql = sql & vbCrLf & "   )"
            End If
        End If
        sql = sql & vbCrLf & "  and not DareRendiconto is null and not AvereRendiconto is null"
        On Error GoTo errore
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The column is read as "Rdare" while the alias is RDare. ADO field lookup by name ignores
        ' case, so both refer to the same column.
        If IsNt(rrcd0("Rdare").Value) = False Then R = R + rrcd0("Rdare").Value
        rrcd0.Close()
        ' SaldoR shows the combined rendiconto balance.
        SaldoR.Text = FormatNumber(R, 2, TriState.False)

        ' Exit Sub returns before the handler below, so a successful run never reaches the error
        ' path.
        Exit Sub

' The error handler shows the error text and passes the current sql to SalvaInTxtComando, so the
' query text that failed is handed on with the error.
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' Resume Next continues at the statement after the one that failed. The remaining queries
        ' still run, and each label is still written with whatever its total holds.
        Resume Next
    End Sub
End Class
