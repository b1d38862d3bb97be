' Drives a three-phase refresh of ProventiPartners within one Sub. A grouped select on the
' recordset rrcd30 supplies one project id at a time. For each project, fourteen correlated
' UPDATEs against partitadoppia are sent through cn, and ProgressBar4 of Avvio_Previsionali then
' advances one step. Once rrcd30 is closed, NULL totals are zeroed, and only after that are the
' totals copied into Precedente, Successivo and the Mese columns, so reversing these phases would
' copy NULLs. Which Mese columns are overwritten depends on Year(Id_DataBilancio) and on
' F_EsistePrevIntroiti.
Partial Module UpdatePrevisionali
    ''' <summary>
    ''' Recomputes the actual partner income columns of ProventiPartners from partitadoppia: SpeseP
    ''' before the row's anno, Spese1 to Spese12 for each month of anno, and SpeseD after it. It
    ''' then turns NULLs into 0 and copies actuals into Precedente, Successivo and, under the rules
    ''' below, Mese1 to Mese12. When IsNt(c_progetto) is False every step is limited to that
    ''' project; otherwise all projects are processed.
    ''' </summary>
    Public Sub Update_Introiti(ByRef c_progetto As Double)
        ' Any runtime error jumps to errore, which closes rrcd30 if it is still open and passes
        ' the error on to the caller. The remaining steps do not run.
        On Error GoTo errore

        ' Project id of the current grouped row. It is read at the top of each pass and appended
        ' to the WHERE of every UPDATE in that pass.
        Dim ID_PROGETTO As Double
        ' Filled only after the loop and the NULL-to-zero steps. The Sub uses nothing of it but
        ' its year.
        Dim DataDef As Date
        ' Result of F_EsistePrevIntroiti for Year(DataDef) and c_progetto. When it is False and a
        ' project was given, the unconditional Mese copy runs.
        Dim Prev_Esiste As Boolean


        ' rrcd30 is opened, walked and closed within this block. The errore handler checks its
        ' State, so a failure inside the block does not leave it open for a later Open.
        With rrcd30
            ' Grouping yields one row per project, so each project's set of UPDATEs runs once no
            ' matter how many account rows it has.
            sql = "select idprogetto from proventipartners "
            ' With a single project, the grouped select returns at most one row, so the loop runs
            ' at most once. It runs zero times when that project has no ProventiPartners rows at
            ' all.
            If IsNt(c_progetto) = False Then
                ' c_progetto is concatenated into the select text as an unquoted number.
                sql = sql & vbCrLf & "  where idprogetto = " & c_progetto
            End If
            sql = sql & vbCrLf & "  group by idprogetto"
            ' A keyset cursor is used so RecordCount is known after MoveLast; ADO's forward-only
            ' cursor reports -1 instead.
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

            ' Both bars are made visible, but this Sub sets only ProgressBar4's Value.
            ' ProgressBar3's Value is not touched here.
            Avvio_Previsionali.ProgressBar3.Visible = True
            Avvio_Previsionali.ProgressBar4.Visible = True

            ' Size of one per-project step. It is a Double so fractional steps accumulate without
            ' truncation, and rounding happens only when Value is assigned. It stays 0 when the
            ' select returns no rows.
            Dim ProgressBar3MoveStep As Double
            ' Unrounded bar position. It advances once per project and falls back to 0 when the
            ' next step would pass Maximum.
            Dim ProgressBar3MoveTotStep As Double
            ' With no rows the step stays 0, the bar is set to 0, and the loop below does not run.
            ' The NULL-to-zero and copy steps after it still execute.
            If .EOF = False Then
                .MoveLast()
                ' One step per project. Example: Maximum 100 with 8 projects gives 12.5 per step;
                ' CInt rounds halves to even, so the bar shows 12, 25, 38, 50, 62, 75, 88, 100.
                ProgressBar3MoveStep = Avvio_Previsionali.ProgressBar4.Maximum / .RecordCount
                ' Returns to the first row after MoveLast so the loop starts at the beginning.
                ' Without it, only the last project would be processed.
                .MoveFirst()
                ' Starting at 0 means the first project moves the bar to exactly one step.
                ProgressBar3MoveTotStep = 0
            End If

            ' With at least one row, the step is Maximum divided by RecordCount, which cannot
            ' exceed Maximum. This test therefore cannot reset anything here, and the bar simply
            ' starts at 0.
            If ProgressBar3MoveTotStep + ProgressBar3MoveStep > Avvio_Previsionali.ProgressBar4.Maximum Then
                ProgressBar3MoveTotStep = 0
            End If
            ' Value takes an Integer. With no rows, both totals are 0 and the bar is cleared.
            Avvio_Previsionali.ProgressBar4.Value = CInt(ProgressBar3MoveTotStep)

            ' One pass per project id. The fourteen UPDATEs run in the fixed order SpeseP, Spese1
            ' to Spese12, SpeseD, each as its own cn.Execute. None of them reads a column another
            ' one writes, so their order among themselves does not change the results.
            Do Until .EOF
                ' Each UPDATE below touches every ProventiPartners row of this project at once.
                ' The ledger sums are computed per row by the correlated subqueries.
                ID_PROGETTO = .Fields("idprogetto").Value

                ' Each statement is built from scratch into sql and run once. The outer table has
                ' no alias, so the subquery refers to the row being updated as ProventiPartners.
                sql = "UPDATE ProventiPartners"
                ' SUM over no matching ledger lines yields NULL rather than 0. That is why the
                ' NULL-to-zero updates after the loop must run after every column has been
                ' recomputed.
                sql = sql & vbCrLf & "    SET SpeseP = (SELECT SUM(AvereRendiconto) AS Speso"
                ' The alias PP names the ledger line being summed. The EXISTS tests below reach
                ' that line through PP, which ties the transaction check to each summed line.
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                ' Correlated to the outer row: a ledger line must match its account, its IdSede
                ' through IdSedeAmm, and its project through IdProgettoRendiconto. Only
                ' AvereRendiconto is summed.
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                ' The year must be strictly below the row's anno, so SpeseP collects everything
                ' before the plan year. For a row with anno N, a transaction in year N-1 or
                ' earlier lands here, one in March of year N lands in Spese3, and one in year N+1
                ' or later lands in SpeseD.
                sql = sql & vbCrLf & " AND Year(DataTransazione) <ProventiPartners.anno"
                ' The Like test runs on the lowercased Nome_Azienda with * wildcards, so the
                ' pattern text anywhere in the name selects this branch. It keeps only ledger
                ' lines whose transaction, matched on numerotransazione and idsede, also has a
                ' line on a Conti account in a group starting with C.IV and IDMastro 3, or in
                ' group D.03.II with IDMastro 2.
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    ' Inside this EXISTS, B ranges over every line of the same transaction,
                    ' including the summed line itself. A line posted directly on a qualifying
                    ' Conti account therefore passes the test on its own.
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    ' like N'C.IV%' accepts any IdGruppi that begins with the text C.IV, whereas
                    ' D.03.II must match exactly. Each alternative also requires its own IDMastro
                    ' value.
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    ' In this branch the whole transaction is dropped when any of its lines, not
                    ' only the summed one, sits on the account from Id_contoApertura() or the one
                    ' from Id_contoChiusuraP().
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE "
                    ' The account ids are fetched each time a statement is built. Per project in
                    ' this branch, Id_contoApertura() is called 13 times (SpeseP, months 1 to 11,
                    ' SpeseD) and Id_contoChiusuraP() 3 times (SpeseP, month 12, SpeseD).
                    sql = sql & vbCrLf & "                     (IdConto = " & Id_contoApertura()
                    sql = sql & vbCrLf & "                     OR IdConto = " & Id_contoChiusuraP()
                    sql = sql & vbCrLf & "                      )"
                    ' Unqualified IdConto, numerotransazione and idsede resolve to BBB, the
                    ' nearest FROM, while pp. reaches the summed line. The transaction pair uses
                    ' idsede, whereas matching to the ProventiPartners row uses IdSedeAmm.
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                ' Closes the subquery opened after SET, so the WHERE that follows filters
                ' ProventiPartners rows, not ledger lines.
                sql = sql & vbCrLf & " ) "
                ' When IsNt(ID_PROGETTO) is True no WHERE is appended, and this UPDATE rewrites
                ' the column on every row of ProventiPartners.
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                ' Runs the SpeseP statement. Every row of the project is rewritten, so a row that
                ' held a value before becomes NULL if no earlier-year line now qualifies.
                cn.Execute(sql)

                'SETTO LE VARIE COLONNE DI SPESA SULLA BASE DELLE PARTITE DOPPIE
                sql = "UPDATE ProventiPartners"
                ' The year is compared with each row's own anno. Rows of one project planned for
                ' different years are therefore filled from different ledger years by the same
                ' statement.
                sql = sql & vbCrLf & "    SET Spese1 = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                ' PP.IDConto here and the unqualified IDConto in the other statements name the
                ' same ledger column, because the innermost FROM at that point is partitadoppia
                ' PP.
                sql = sql & vbCrLf & " WHERE (PP.IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) =ProventiPartners.anno"
                ' Spese1 to Spese12 differ only in this month number and, for month 12, in the
                ' excluded account.
                sql = sql & vbCrLf & " AND MONTH(DataTransazione) =1"
                ' This branch text is identical in SpeseP and the twelve month statements, so a
                ' ledger line is treated the same way in each of those columns. Only SpeseD has a
                ' narrower version.
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    ' Months 1 to 11 drop any transaction that also has a line on the
                    ' Id_contoApertura() account. A transaction is identified by the pair
                    ' numerotransazione and idsede, so the same number under another idsede is not
                    ' excluded.
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoApertura() & ")"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                cn.Execute(sql)


                sql = "UPDATE ProventiPartners"
                ' February. A transaction on any day of month 2 in the row's anno counts here. The
                ' time part of DataTransazione plays no role, because only Year and MONTH are
                ' tested.
                sql = sql & vbCrLf & "    SET Spese2 = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) =ProventiPartners.anno"
                sql = sql & vbCrLf & " AND MONTH(DataTransazione) =2"
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoApertura() & ")"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                cn.Execute(sql)

                sql = "UPDATE ProventiPartners"
                ' From here to Spese11, the statements differ only in the SET column and the month
                ' literal. A change to any filter has to be repeated in each of them, and in
                ' Spese12, SpeseP and SpeseD, to keep the columns consistent.
                sql = sql & vbCrLf & "    SET Spese3 = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) =ProventiPartners.anno"
                sql = sql & vbCrLf & " AND MONTH(DataTransazione) =3"
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoApertura() & ")"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                cn.Execute(sql)

                sql = "UPDATE ProventiPartners"
                ' The SET column and the month literal must agree. Setting Spese4 with MONTH = 5
                ' would put May totals into April and leave April unrecomputed.
                sql = sql & vbCrLf & "    SET Spese4 = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) =ProventiPartners.anno"
                sql = sql & vbCrLf & " AND MONTH(DataTransazione) =4"
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoApertura() & ")"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                cn.Execute(sql)
                ' No blank line separates the statements from here on. Each one still starts by
                ' reassigning sql, so no text carries over from the previous statement.
                sql = "UPDATE ProventiPartners"
                sql = sql & vbCrLf & "    SET Spese5 = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) =ProventiPartners.anno"
                ' A ledger line with a NULL DataTransazione fails every Year and MONTH comparison,
                ' so it is counted in none of the fourteen columns.
                sql = sql & vbCrLf & " AND MONTH(DataTransazione) =5"
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoApertura() & ")"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                cn.Execute(sql)

                sql = "UPDATE ProventiPartners"
                sql = sql & vbCrLf & "    SET Spese6 = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) =ProventiPartners.anno"
                sql = sql & vbCrLf & " AND MONTH(DataTransazione) =6"
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoApertura() & ")"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                cn.Execute(sql)
                ' Each statement recomputes its column for every row of the project, not just
                ' changed ones. Running it again on an unchanged ledger writes the same values.
                sql = "UPDATE ProventiPartners"
                sql = sql & vbCrLf & "    SET Spese7 = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) =ProventiPartners.anno"
                sql = sql & vbCrLf & " AND MONTH(DataTransazione) =7"
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoApertura() & ")"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                cn.Execute(sql)
                sql = "UPDATE ProventiPartners"
                sql = sql & vbCrLf & "    SET Spese8 = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) =ProventiPartners.anno"
                sql = sql & vbCrLf & " AND MONTH(DataTransazione) =8"
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoApertura() & ")"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                cn.Execute(sql)
                sql = "UPDATE ProventiPartners"
                sql = sql & vbCrLf & "    SET Spese9 = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) =ProventiPartners.anno"

                sql = sql & vbCrLf & " AND MONTH(DataTransazione) =9"
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoApertura() & ")"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                cn.Execute(sql)
                sql = "UPDATE ProventiPartners"
                sql = sql & vbCrLf & "    SET Spese10 = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) =ProventiPartners.anno"
                sql = sql & vbCrLf & " AND MONTH(DataTransazione) =10"
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoApertura() & ")"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                cn.Execute(sql)
                sql = "UPDATE ProventiPartners"
                sql = sql & vbCrLf & "    SET Spese11 = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) =ProventiPartners.anno"
                sql = sql & vbCrLf & " AND MONTH(DataTransazione) =11"
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoApertura() & ")"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                cn.Execute(sql)

                sql = "UPDATE ProventiPartners"
                sql = sql & vbCrLf & "    SET Spese12 = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) =ProventiPartners.anno"
                sql = sql & vbCrLf & " AND MONTH(DataTransazione) =12"
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3)) OR"
                    sql = sql & vbCrLf & "   ((C.IdGruppi = N'D.03.II') AND (C.IDMastro = 2)) )"
                    sql = sql & vbCrLf & " )) "
                Else
                    ' Month 12 excludes transactions that touch the Id_contoChiusuraP() account.
                    ' Months 1 to 11 exclude only the Id_contoApertura() account, and SpeseP and
                    ' SpeseD exclude both. Changing one branch alone shifts totals between these
                    ' columns.
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoChiusuraP() & ")"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                If IsNt(ID_PROGETTO) = False Then
                    sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                End If
                cn.Execute(sql)

                sql = "UPDATE ProventiPartners"
                ' SpeseD has no upper year bound. A row for year N also collects lines from N+2,
                ' N+3 and later.
                sql = sql & vbCrLf & "    SET SpeseD = (SELECT SUM(AvereRendiconto) AS Speso"
                sql = sql & vbCrLf & " FROM  partitadoppia PP"
                sql = sql & vbCrLf & " WHERE (IDConto = ProventiPartners.idconto) AND (IdSedeAmm=ProventiPartners.IdSede) AND (IdProgettoRendiconto=ProventiPartners.idProgetto) "
                sql = sql & vbCrLf & " AND Year(DataTransazione) >ProventiPartners.anno"
                If LCase(Nome_Azienda) Like "*evdarex*" Then
                    sql = sql & vbCrLf & "  and ( EXISTS"
                    sql = sql & vbCrLf & "  (SELECT B.idconto FROM  Partitadoppia AS B INNER JOIN Conti C on B.idconto= C.idconto "
                    sql = sql & vbCrLf & "   WHERE"
                    sql = sql & vbCrLf & "  (B.numerotransazione = PP.numerotransazione"
                    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
                    sql = sql & vbCrLf & "  and "
                    ' For SpeseD this branch accepts only the C.IV group with IDMastro 3. The
                    ' D.03.II alternative used by SpeseP and the twelve months is absent here.
                    sql = sql & vbCrLf & "    (((C.IdGruppi like N'C.IV%') AND (C.IDMastro = 3))"
                    ' Closes the OR group, which here holds a single alternative. The three
                    ' closing parts must still balance the parentheses opened by "and ( EXISTS"
                    ' and the subquery.
                    sql = sql & vbCrLf & "    )"
                    sql = sql & vbCrLf & " )) "
                Else
                    sql = sql & vbCrLf & " AND NOT ( EXISTS"
                    sql = sql & vbCrLf & "                    (SELECT IdConto"
                    sql = sql & vbCrLf & "                     FROM  Partitadoppia BBB"
                    sql = sql & vbCrLf & "                     WHERE "
                    sql = sql & vbCrLf & "                     (IdConto = " & Id_contoApertura()
                    sql = sql & vbCrLf & "                     OR IdConto = " & Id_contoChiusuraP()
                    sql = sql & vbCrLf & "                      )"
                    sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
                End If
                sql = sql & vbCrLf & " ) "
                ' Unlike the columns above, SpeseD is always filtered by ID_PROGETTO, whatever
                ' IsNt returns for it.
                sql = sql & vbCrLf & " WHERE idProgetto=" & ID_PROGETTO
                ' Last of the fourteen statements for this project. The bar moves only after all
                ' of them succeed, so after a failure it still shows the previous project's
                ' position.
                cn.Execute(sql)

                ' Restarts the bar at 0 when the next step would pass Maximum. A Windows Forms
                ' ProgressBar throws if Value is set above Maximum.
                If ProgressBar3MoveTotStep + ProgressBar3MoveStep > Avvio_Previsionali.ProgressBar4.Maximum Then
                    ProgressBar3MoveTotStep = 0
                End If
                ' The step is added after the wrap check, so after a wrap the bar shows one step,
                ' not 0.
                ProgressBar3MoveTotStep = ProgressBar3MoveTotStep + ProgressBar3MoveStep
                ' With Maximum 100 and 4 projects the step is 25. Before the last project the wrap
                ' test sees 75 + 25 = 100, which is not above Maximum, so the last project sets
                ' Value to exactly 100.
                Avvio_Previsionali.ProgressBar4.Value = CInt(ProgressBar3MoveTotStep)
                ' Advances to the next project id. EOF after the last row ends the loop.
                .MoveNext()
            Loop
            ' Closing lets the shared rrcd30 be opened again on the next call; ADO refuses Open on
            ' a recordset that is already open.
            .Close()
        End With

        ' Uses the same scope as the initial select: every project, or only c_progetto. Rows whose
        ' subquery found no ledger lines get 0 here.
        sql = "UPDATE ProventiPartners set SpeseP=0 where SpeseP is null"
        If IsNt(c_progetto) = False Then
            ' The statement already has a WHERE, so the project filter is joined with "and". The
            ' copy steps further down have no WHERE of their own and start theirs with "Where"
            ' instead.
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        ' Only NULL cells are touched, so every total the loop wrote stays as it is.
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners set SpeseD=0 where SpeseD is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE ProventiPartners set Spese1=0 where Spese1 is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners set Spese2=0 where Spese2 is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners set Spese3=0 where Spese3 is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners set Spese4=0 where Spese4 is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners set Spese5=0 where Spese5 is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners set Spese6=0 where Spese6 is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners set Spese7=0 where Spese7 is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners set Spese8=0 where Spese8 is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners set Spese9=0 where Spese9 is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners set Spese10=0 where Spese10 is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners set Spese11=0 where Spese11 is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners set Spese12=0 where Spese12 is null"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and idProgetto=" & c_progetto
        End If
        ' After this statement, no Spese column in scope is NULL, and the copies below read these
        ' columns.
        cn.Execute(sql)

        ' Precedente and Successivo are copied from the actuals for every row in scope, whatever
        ' the row's year or forecast. The Mese columns are copied below only under conditions.
        sql = "UPDATE ProventiPartners set Precedente = SpeseP"
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " Where idProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        ' Successivo now mirrors SpeseD for every row in scope, whatever Prev_Esiste turns out to
        ' be below.
        sql = "UPDATE ProventiPartners set Successivo=SpeseD "
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " Where idProgetto=" & c_progetto
        End If
        cn.Execute(sql)


        ' Year(DataDef) is the cut-off year for both the forecast check and the overwrite steps
        ' below.
        DataDef = Id_DataBilancio
        ' When no forecast exists for Year(DataDef) and a single project was given, every row of
        ' that project, whatever its anno, has Mese1 to Mese12 overwritten with the actuals. With
        ' no project given this block is skipped, and only the year rule below applies.
        Prev_Esiste = F_EsistePrevIntroiti(Year(DataDef), c_progetto)
        'se non c'è preventivo per quest'anno e anche il prossimo allora metto le spese confermate come mese
        'e non devo metterne 0 l'attuale
        If Prev_Esiste = False And IsNt(c_progetto) = False Then
            'ci sono spese ma non c'è prev per quest'anno allora lo metto tutto uguale
            sql = "UPDATE ProventiPartners set Mese1=Spese1 "
            ' Runs after the NULL-to-zero steps, so a month with no ledger lines becomes 0 here,
            ' not NULL.
            sql = sql & vbCrLf & " where "
            ' There is no IsNt test here because the enclosing If already required
            ' IsNt(c_progetto) to be False.
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)
            sql = "UPDATE ProventiPartners Set Mese2=Spese2 "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)

            sql = "UPDATE ProventiPartners Set Mese3=Spese3 "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)
            sql = "UPDATE ProventiPartners Set Mese4=Spese4 "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)
            sql = "UPDATE ProventiPartners Set Mese5=Spese5 "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)
            sql = "UPDATE ProventiPartners Set Mese6=Spese6 "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)
            sql = "UPDATE ProventiPartners Set Mese7=Spese7 "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)
            sql = "UPDATE ProventiPartners Set Mese8=Spese8 "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)
            sql = "UPDATE ProventiPartners Set Mese9=Spese9 "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)
            sql = "UPDATE ProventiPartners Set Mese10=Spese10 "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)
            sql = "UPDATE ProventiPartners Set Mese11=Spese11 "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)
            sql = "UPDATE ProventiPartners Set Mese12=Spese12 "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)
            sql = "UPDATE ProventiPartners Set Precedente=SpeseP "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & "  IdProgetto=" & c_progetto
            cn.Execute(sql)
        Else
            'ok c'è il preventivo la sitiemo sulla base delle sue date
        End If
        'END update
        sql = "UPDATE ProventiPartners set Mese1=Spese1 "
        ' anno < Year(DataDef) + 1 means anno up to and including Year(DataDef). With DataDef in
        ' year N, rows for year N and earlier take the actuals in Mese1 to Mese12, and later years
        ' keep their forecast.
        sql = sql & vbCrLf & " where anno < " & Year(DataDef) + 1
        ' With a project given, both conditions must hold, so rows of other projects are left
        ' alone even when their anno qualifies.
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        ' Rows with anno after Year(DataDef) keep their Mese values. Their forecast survives,
        ' while their Spese columns still show whatever actuals exist for that year.
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners Set Mese2=Spese2 "
        ' Year(DataDef) + 1 is computed in VB before concatenation, so the text sent is a single
        ' integer literal.
        sql = sql & vbCrLf & " where anno < " & Year(DataDef) + 1
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE ProventiPartners Set Mese3=Spese3 "
        sql = sql & vbCrLf & " where anno < " & Year(DataDef) + 1
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners Set Mese4=Spese4 "
        sql = sql & vbCrLf & " where anno < " & Year(DataDef) + 1
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners Set Mese5=Spese5 "
        sql = sql & vbCrLf & " where anno < " & Year(DataDef) + 1
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners Set Mese6=Spese6 "
        sql = sql & vbCrLf & " where anno < " & Year(DataDef) + 1
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners Set Mese7=Spese7 "
        sql = sql & vbCrLf & " where anno < " & Year(DataDef) + 1
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners Set Mese8=Spese8 "
        sql = sql & vbCrLf & " where anno < " & Year(DataDef) + 1
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners Set Mese9=Spese9 "
        sql = sql & vbCrLf & " where anno < " & Year(DataDef) + 1
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners Set Mese10=Spese10 "
        sql = sql & vbCrLf & " where anno < " & Year(DataDef) + 1
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners Set Mese11=Spese11 "
        sql = sql & vbCrLf & " where anno < " & Year(DataDef) + 1
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProventiPartners Set Mese12=Spese12 "
        sql = sql & vbCrLf & " where anno < " & Year(DataDef) + 1
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        ' After this statement, Mese1 to Mese12 equal Spese1 to Spese12 on every row in scope
        ' whose anno is at most Year(DataDef).
        cn.Execute(sql)
        'SE E' VECCHIO LO PORTO TUTTO PREC
        sql = "UPDATE ProventiPartners Set Precedente=SpeseP "
        sql = sql & vbCrLf & " Where anno < " & Year(DataDef) + 1
        If IsNt(c_progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto=" & c_progetto
        End If
        cn.Execute(sql)
        ' Keeps the normal path from falling into the errore handler.
        Exit Sub
' Reached from any failing statement after On Error, whether inside the With block or in the
' UPDATEs that follow it.
errore:
        ' Err.GetException returns the exception that caused the jump. It is taken before Close
        ' runs, so a second error cannot replace it.
        Dim errore_ex As Exception = Err.GetException()
        ' When the failure comes after the loop, rrcd30 is already closed and is left alone.
        ' Calling Close on a closed ADO recordset would itself raise an error and hide the first
        ' one.
        If rrcd30.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd30.Close()
        ' The caller receives the original exception object, so its type and message are those of
        ' the failing statement, not of this handler.
        Throw errore_ex
    End Sub
End Module
