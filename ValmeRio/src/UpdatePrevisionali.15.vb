' Rebuilds and tidies the yearly forecast rows in table PrevisionaleAnno by building SQL text in
' the shared sql variable and running it on cn. Rifai_PrevisionaleRapido drives the process. It
' purges empty rows and adds optional columns. It then calls a fixed chain of loaders and
' updaters, each followed by AmendNullPrev, and finishes with PrevPulizia and deletions of rows
' outside the project's years. Update_PrecedentiOpened carries each prior year's totals into
' Precedente, and PrevPulizia removes empty rows tied to a redundant seat and clamps values.
' Statements that append the C_Progetto filter are limited to that IdProposta when IsNothing.IsNt
' reports it as not nothing; otherwise they touch every proposal.
Partial Module UpdatePrevisionali

    Public Sub Update_PrecedentiOpened(ByVal C_progetto As Double, ByVal Anno As Integer)
        ' While this handler is active, a failing statement sends its sql text to
        ' SalvaInTxtComando and execution resumes at the next line, so later updates still run
        ' after an earlier one fails.
        On Error GoTo Errore


        Dim F As String
        F = "Avvio_Previsionali"
        ' The progress label is touched only when the Avvio_Previsionali form is reported loaded
        ' by TreatForms.IsLd, so the method also runs without that form.
        If TreatForms.IsLd(F) = True Then
            Avvio_Previsionali.Label6.Text = "Amend Expenditure reported from previous Year "
            Avvio_Previsionali.Refresh()
        End If

        'cancello in Mese1 i valori successivi 
        sql = "UPDATE PrevisionaleAnno set Successivo = 0"
        ' Clears Successivo only on IdRisorsa 1 rows whose Anno equals the year of the proposal's
        ' IdDateProroga, meaning the final year of the project.
        sql = sql & vbCrLf & " WHERE ( IdRisorsa = 1) "

        If IsNothing.IsNt(C_progetto) = False Then
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        End If
        sql = sql & vbCrLf & " and ANNO =  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"
        cn.Execute(sql)


        ' Sets Precedente on rows of year Anno+1 to the prior year's Precedente plus Mese1..Mese12
        ' for the same account, resource and seat. For example, prior-year Precedente 100 with
        ' months totalling 50 gives 150. The subquery is not correlated on IdProposta, so it sums
        ' every proposal's matching rows.
        sql = "UPDATE PrevisionaleAnno set Precedente ="
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " SUM(Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno = PrevisionaleAnno.anno-1)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE ( IdRisorsa = 1) AND Anno= " & Anno + 1
        ' The NOT ... IS NULL guard repeats the subquery so rows without any prior-year match keep
        ' their current Precedente instead of being set to NULL.
        sql = sql & vbCrLf & " AND NOT  (Select "
        sql = sql & vbCrLf & " SUM(Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno =PrevisionaleAnno.anno-1)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
        sql = sql & vbCrLf & " ) IS NULL"

        If IsNothing.IsNt(C_progetto) = False Then
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        End If
        cn.Execute(sql)


        ' Same carry-forward for IdRisorsa 7, but the source is always seat 1 of the prior year.
        ' No Anno filter is applied here, so every year that has prior-year data is recalculated,
        ' not only Anno+1.
        sql = "UPDATE PrevisionaleAnno set Precedente ="
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " SUM(Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno = PrevisionaleAnno.anno-1)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = 7)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = 1)"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Where   ( IdRisorsa = 7)"
        sql = sql & vbCrLf & "AND NOT  (Select "
        sql = sql & vbCrLf & " SUM(Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno =PrevisionaleAnno.anno-1)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = 7)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = 1)"
        sql = sql & vbCrLf & " ) IS NULL"

        If IsNothing.IsNt(C_progetto) = False Then
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        End If
        cn.Execute(sql)


        ' Runs across the whole table, not just C_progetto, turning any NULL Precedente left by
        ' the updates above into 0.
        sql = "UPDATE PrevisionaleAnno Set Precedente=0 where Precedente is NULL "
        cn.Execute(sql)

        Exit Sub
Errore:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub



    ''' <summary>
    ''' Deletes forecast rows that carry no values for IdRisorsa 1. It then clamps negative monthly
    ''' values to zero and records OverSpent. The four deletes share the all-zero filter and differ
    ''' only in how the row's seat relates to the project's seat and to a seat-1 row.
    ''' </summary>
    Public Sub PrevPulizia(ByVal C_Progetto As Double)
        On Error GoTo Errore

        '1) Se idrisorsa=1 e idsedecompetenza=1 e non ESISTE UNA RIGA CON PROPOSTA e IDRISORSA UGUALE MA CON SEDE CORRETTA
        'VUOL DIRE CHE QUESTA RIGA è idsedecompetenza errata SENZA ULTERIORI INFORMAZIONI
        'DEVE ESSERE ELIMINATA

        sql = "delete from Previsionaleanno where"
        ' A row qualifies only when Budget, Precedente, Successivo, SpeseP, SpeseD and every Mese
        ' and Spese column are zero, so rows holding any amount are never removed here.
        sql = sql & vbCrLf & "  idrisorsa = 1"
        sql = sql & vbCrLf & " and BUDGET =0"
        sql = sql & vbCrLf & " and mese1 =0"
        sql = sql & vbCrLf & " and Spese1 =0"
        sql = sql & vbCrLf & " and SpeseP =0"
        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " AND Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"

        ' Month 1 is already in the filter above, so the loop appends months 2 to 12.
        For i = 2 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"
        Next i

        ' Removes empty rows whose seat differs from the project's idsede. If the subquery yields
        ' NULL, the comparison is unknown and the row stays.
        sql = sql & vbCrLf & " AND NOT idsedecompetenza ="
        sql = sql & vbCrLf & "              (SELECT idsede From PROGETTI AS P"
        sql = sql & vbCrLf & "               WHERE  Id = previsionaleanno.idProposta)"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "delete from Previsionaleanno where"
        sql = sql & vbCrLf & "  idrisorsa = 1"
        sql = sql & vbCrLf & " and BUDGET =0"
        sql = sql & vbCrLf & " and mese1 =0"
        sql = sql & vbCrLf & " and Spese1 =0"
        sql = sql & vbCrLf & " and SpeseP =0"
        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " AND Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"

        For i = 2 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"
        Next i

        ' The opposite case keeps only empty rows that sit on the project's own seat. They are
        ' deleted when some seat-1 row exists for the same account and year. The EXISTS is not
        ' limited by proposal or resource.
        sql = sql & vbCrLf & " AND idsedecompetenza ="
        sql = sql & vbCrLf & "              (SELECT idsede From PROGETTI AS P"
        sql = sql & vbCrLf & "               WHERE  Id = previsionaleanno.idProposta)"

        sql = sql & vbCrLf & " AND EXISTS (Select  IdConto From previsionaleanno PP"
        sql = sql & vbCrLf & "               WHERE    ANNO = previsionaleanno.ANNO"
        sql = sql & vbCrLf & "               AND      IdConto = previsionaleanno.IdConto"
        sql = sql & vbCrLf & "               AND      IdSedecompetenza = 1"
        sql = sql & vbCrLf & "               )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        '1) Se idrisorsa=1 e idsedecompetenza=1 e non ESISTE UNA RIGA CON PROPOSTA e IDRISORSA UGUALE MA CON SEDE CORRETTA
        'VUOL DIRE CHE QUESTA RIGA è idsedecompetenza errata SENZA ULTERIORI INFORMAZIONI
        'DEVE ESSERE ELIMINATA SE HA BUDGET =0 MA se ha un conto a budget ED Ha BUDGET =0
        'DEVO ELIMINARE PRIMA LE RIGHE CON MESE1 NON NULLO  

        sql = "delete from Previsionaleanno where"
        sql = sql & vbCrLf & "  idrisorsa = 1"
        sql = sql & vbCrLf & " and BUDGET =0"
        sql = sql & vbCrLf & " and mese1 =0"
        sql = sql & vbCrLf & " and Spese1 =0"
        sql = sql & vbCrLf & " and SpeseP =0"
        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " AND Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"

        For i = 2 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"
        Next i

        sql = sql & vbCrLf & " AND idsedecompetenza ="
        sql = sql & vbCrLf & "              (SELECT idsede From PROGETTI AS P"
        sql = sql & vbCrLf & "               WHERE  Id = previsionaleanno.idProposta)"

        ' Adds two conditions. The account's total FirstBudget+Revisions in conti must be
        ' non-zero. A seat-1 row for the same account and year must hold Budget equal to that
        ' total. For example, FirstBudget 1000 plus Revisions 200 needs a seat-1 Budget of 1200.
        sql = sql & vbCrLf & " AND NOT      (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql = sql & vbCrLf & "                FROM  conti C        "
        sql = sql & vbCrLf & "                where  (Idconto=PrevisionaleAnno.Idconto)) =0"
        sql = sql & vbCrLf & " AND EXISTS (Select  idConto From previsionaleanno P"
        sql = sql & vbCrLf & "               WHERE  IdConto = previsionaleanno.idConto"
        sql = sql & vbCrLf & "               AND  ANNO = previsionaleanno.ANNO"
        sql = sql & vbCrLf & "               AND  IdSedecompetenza = 1"
        sql = sql & vbCrLf & "               AND  Budget= (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql = sql & vbCrLf & "                       FROM  conti C        "
        sql = sql & vbCrLf & "                        where "
        sql = sql & vbCrLf & "                        (Idconto=PrevisionaleAnno.Idconto)"
        ' This >0 test sits inside the WHERE of the Budget subquery. When the total is not
        ' positive the subquery returns NULL, Budget = NULL never matches, and the row is kept.
        sql = sql & vbCrLf & "              AND      (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql = sql & vbCrLf & "                                    FROM  conti C        "
        sql = sql & vbCrLf & "                                    where "
        sql = sql & vbCrLf & "                                    (Idconto=PrevisionaleAnno.Idconto)) >0"
        sql = sql & vbCrLf & "               )"
        sql = sql & vbCrLf & ")             "
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' Same as the previous delete.
        sql = "delete from Previsionaleanno where"
        sql = sql & vbCrLf & "  idrisorsa = 1"
        sql = sql & vbCrLf & " and BUDGET =0"
        sql = sql & vbCrLf & " and mese1 =0"
        sql = sql & vbCrLf & " and Spese1 =0"
        sql = sql & vbCrLf & " and SpeseP =0"
        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " AND Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"

        For i = 2 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"
        Next i

        sql = sql & vbCrLf & " AND idsedecompetenza ="
        sql = sql & vbCrLf & "              (SELECT idsede From PROGETTI AS P"
        sql = sql & vbCrLf & "               WHERE  Id = previsionaleanno.idProposta)"

        sql = sql & vbCrLf & " AND NOT      (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql = sql & vbCrLf & "                FROM  conti C        "
        sql = sql & vbCrLf & "                where  (Idconto=PrevisionaleAnno.Idconto)) =0"
        sql = sql & vbCrLf & " AND EXISTS (Select  idConto From previsionaleanno P"
        sql = sql & vbCrLf & "               WHERE  IdConto = previsionaleanno.idConto"
        sql = sql & vbCrLf & "               AND  ANNO = previsionaleanno.ANNO"
        sql = sql & vbCrLf & "               AND  IdSedecompetenza = 1"
        sql = sql & vbCrLf & "               AND  Budget= (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql = sql & vbCrLf & "                       FROM  conti C        "
        sql = sql & vbCrLf & "                        where "
        sql = sql & vbCrLf & "                        (Idconto=PrevisionaleAnno.Idconto)"
        sql = sql & vbCrLf & "              AND      (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql = sql & vbCrLf & "                                    FROM  conti C        "
        sql = sql & vbCrLf & "                                    where "
        sql = sql & vbCrLf & "                                    (Idconto=PrevisionaleAnno.Idconto)) >0"
        sql = sql & vbCrLf & "               )"
        sql = sql & vbCrLf & ")             "
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' One UPDATE per month column, twelve statements in all, replacing negative Mese values
        ' with 0.
        For i As Integer = 1 To 12

            'Metto a Zero tutti i Mese minori di 0
            sql = "UPDATE PrevisionaleAnno Set Mese" & i & "= 0 "
            sql = sql & vbCrLf & " where Mese" & i & " <0"
            If IsNothing.IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)
        Next i

        ' For example, Precedente 1500 and Budget 1200 give OverSpent 300. Rows where Precedente
        ' does not exceed Budget keep whatever OverSpent they already had.
        sql = "Update previsionaleanno Set OverSpent = Precedente - Budget"
        sql = sql & vbCrLf & " WHERE   Precedente>Budget  "
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        Exit Sub
Errore:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs the complete forecast rebuild for one proposal or for all of them. PChiusi is passed
    ''' through to the steps that accept it.
    ''' </summary>
    Public Sub Rifai_PrevisionaleRapido(ByVal C_Progetto As Double, ByVal PChiusi As Boolean)

        ' This default is assigned before the error handler is installed.
        If IsNothing.IsNt(NomeContabilità) = True Then
            NomeContabilità = "Partitadoppia"
        End If
        On Error GoTo Errore
        'leggo i conti che non hanno budget iniziale

        sql = "delete from PrevisionaleAnno where "
        ' Removes rows with zero Precedente, months and Successivo only when the account's conti
        ' budget total is non-zero. Accounts with a zero total, or with no conti rows (NULL
        ' total), keep their empty rows. Budget and Spese columns are not checked.
        sql = sql & vbCrLf & "       Precedente = 0 and Mese1 =0 and Mese2  =0 And Mese3 =0 And  Mese4 =0 And  Mese5 =0 And  Mese6 =0 And  Mese7 =0 "
        sql = sql & vbCrLf & "       And  Mese8 =0 And  Mese9 =0 And  Mese10 =0 And  Mese11 =0 And  Mese12=0 and Successivo=0"
        sql = sql & vbCrLf & " AND NOT      (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql = sql & vbCrLf & "                FROM  conti C        "
        sql = sql & vbCrLf & "                where  (Idconto=PrevisionaleAnno.Idconto)) =0"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND idProposta =" & C_Progetto
        End If
        cn.Execute(sql)

        ' From here on, errors are skipped without reaching Errore or SalvaInTxtComando. The ALTER
        ' TABLE statements rely on this when the columns already exist.
        On Error Resume Next

        sql = "ALTER TABLE PrevisionaleAnno ADD"
        sql = sql & vbCrLf & " DataIni smalldatetime NULL"
        sql = sql & vbCrLf & ",DataFin smalldatetime NULL"
        sql = sql & vbCrLf & ",Mesi int NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE PrevisionaleAnno ADD"
        sql = sql & vbCrLf & " DataIniP smalldatetime NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE PrevisionaleAnno ADD"
        sql = sql & vbCrLf & " SiNo Bit NULL"
        cn.Execute(sql)
        ' Resets SiNo on every row of the table on each run, regardless of C_Progetto.
        sql = "UPDATE PrevisionaleAnno SET SiNo =0"
        cn.Execute(sql)


        sql = "ALTER TABLE PrevisionaleAnno ADD"
        sql = sql & vbCrLf & " PMese numeric(19, 2) NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE PrevisionaleAnno ADD"
        sql = sql & vbCrLf & " BudgetTot numeric(19, 2) NULL"
        sql = sql & vbCrLf & ", BudgetOr numeric(19, 2) NULL"
        sql = sql & vbCrLf & ", BudgetDif numeric(19, 2) NULL"
        cn.Execute(sql)

        ' The order of these calls is the rebuild sequence. Each step is followed by
        ' AmendNullPrev, so the next step reads rows already amended by the previous one.
        UpdateCash(C_Progetto)
        AmendNullPrev(C_Progetto)
        LoadCashDaPrev(C_Progetto)
        AmendNullPrev(C_Progetto)
        LoadMissingPrev(C_Progetto)
        AmendNullPrev(C_Progetto)

        LoadExpPrevPeriod(C_Progetto, PChiusi)
        AmendNullPrev(C_Progetto)
        UpdatePrevCloseP(C_Progetto, PChiusi)
        AmendNullPrev(C_Progetto)

        Dim F As String
        F = "Avvio_Previsionali"
        If TreatForms.IsLd(F) = True Then
            Avvio_Previsionali.Label6.Text = "Amend Expenditure reported from previous Year "
            Avvio_Previsionali.Refresh()
        End If

        Update_Precedenti(C_Progetto, PChiusi) ' serve per le Perenti da molto tempo
        AmendNullPrev(C_Progetto)

        ReLoadMissingPrev(C_Progetto)
        AmendNullPrev(C_Progetto)

        Update_BudgetRapido(C_Progetto, PChiusi)
        AmendNullPrev(C_Progetto)

        Update_Successivi(C_Progetto, PChiusi)
        AmendNullPrev(C_Progetto)


        UpdateArrotPrev(C_Progetto)
        ' UpdatePrevCloseP and Update_Precedenti run a second time here, after the rounding pass,
        ' so carried-forward values reflect the adjusted figures.
        UpdatePrevCloseP(C_Progetto, PChiusi)
        Update_Precedenti(C_Progetto, PChiusi)
        AmendNullPrev(C_Progetto)

        Update_PrevisionaleRapido(C_Progetto, PChiusi)
        AmendNullPrev(C_Progetto)
        Update_PrevisionaleRapidoCaricaMese(C_Progetto, PChiusi)
        AmendNullPrev(C_Progetto)

        Update_SuccessiviOpenY(C_Progetto, PChiusi)
        AmendNullPrev(C_Progetto)


        UpdateArrotPrevUltimo(C_Progetto)
        ControlloFinaleBudget(C_Progetto)

        ' Cleanup runs after the final budget check, so its deletions and OverSpent values see the
        ' finished numbers.
        PrevPulizia(C_Progetto)

        'Devo eliminare le righe con ANNO < ANNO INIZIO PROGETTO
        sql = "Delete FROM previsionaleanno "
        ' Removes rows for years before the row's own DataIni when the sum of Budget, SpeseP,
        ' Precedente and all Spese and Mese columns is 0. For example, a single Mese3 of 50 keeps
        ' the row.
        sql = sql & vbCrLf & " WHERE ANNO <  Year(DataIni)"
        sql = sql & vbCrLf & " AND     (Budget+"
        sql = sql & vbCrLf & "SpeseP"
        For i = 1 To 12
            sql = sql & vbCrLf & "+Spese" & i
            sql = sql & vbCrLf & "+Mese" & i
        Next i
        sql = sql & vbCrLf & "+Precedente"
        sql = sql & vbCrLf & ") =0 "
        sql = sql & vbCrLf & " AND  not DataIni IS NULL "
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        'Devo eliminare le righe con ANNO > ANNO PROROGA
        sql = "Delete FROM previsionaleanno "
        ' Removes rows for years after the proposal's IdDateProroga year, whatever amounts they
        ' hold. This delete has no C_Progetto filter, and it applies only where DataFin is set.
        sql = sql & vbCrLf & " WHERE  ANNO >  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"
        sql = sql & vbCrLf & " AND  not DataFin IS NULL "
        cn.Execute(sql)

        'Devo eliminare le righe con ANNO < ANNO INIZIO
        sql = "Delete FROM previsionaleanno "
        ' Removes rows for years before the proposal's IdDateStart year, again for every proposal
        ' and regardless of amounts. As in the delete above, the guard tests DataFin rather than
        ' DataIni.
        sql = sql & vbCrLf & " WHERE  ANNO <  (Select Year(IdDateStart) from Progetti P Where  id  = Previsionaleanno.idproposta)"
        sql = sql & vbCrLf & " AND  not DataFin IS NULL "
        cn.Execute(sql)

        Exit Sub
Errore:
        ' Only failures in the initial purge reach this handler, because On Error Resume Next
        ' replaces it for the remainder of the method.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


End Module
