' Reworks the yearly forecast rows in previsionaleanno so that a row's starting amount, twelve
' monthly amounts and remainder add up to its budget. Both routines build SQL text in the shared
' sql variable and run it on the cn connection. Unless IsNt(C_Progetto) holds, they act on that
' one project only. UpdateArrotPrevUltimo moves each row's leftover into the month of the
' project's IdDateProroga. CorreggiErroriFine finds accounts whose forecast total differs from the
' budget through two views, rebuilds their rows in a scratch table named with NomePc, deletes the
' originals and inserts the rebuilt rows back, so its steps depend on the order written.
Partial Module UpdatePrevisionali

    ''' <summary>
    ''' Handles only rows whose ANNO equals the year of the owning project's IdDateProroga. The
    ''' leftover budget is worked out, added to the month of that date, and then cleared.
    ''' </summary>
    Public Sub UpdateArrotPrevUltimo(ByVal C_Progetto As Double)
        Dim i As Integer

        ' Successivo is the part of the budget not yet placed. For example, budget 1000,
        ' Precedente 200 and months totalling 700 give 100. If budget or any month is NULL, the
        ' result is NULL.
        sql = "Update previsionaleanno Set Successivo  ="
        sql = sql & vbCrLf & " (budget - Precedente-Mese1-Mese2- Mese3- Mese4- Mese5- Mese6- Mese7- Mese8- Mese9- Mese10- Mese11- Mese12) "
        sql = sql & vbCrLf & "WHERE  ANNO =  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"
        ' Without this filter, every project's rows for its IdDateProroga year are recalculated.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' Turns the NULL results of the step above into 0 so the month additions below stay
        ' numeric. This statement has no project filter and acts on the whole table.
        sql = "Update previsionaleanno Set Successivo  = 0 where successivo is null"
        cn.Execute(sql)

        ' Each pass changes only rows whose project's IdDateProroga falls in month i. With the
        ' earlier example and a June date, Mese6 gains 100.
        For i = 1 To 12
            sql = "Update previsionaleanno Set Mese" & i & "  =Mese" & i & " + Successivo "
            sql = sql & vbCrLf & " Where ANNO =  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"
            sql = sql & vbCrLf & " and (Select Month(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)=" & i
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " AND  "
                sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)
        Next
        ' Must come after the loop: the leftover now sits in a month, and keeping it in Successivo
        ' would count it twice in Precedente plus months plus Successivo.
        sql = "Update previsionaleanno Set Successivo  =0   "
        sql = sql & vbCrLf & " Where ANNO =  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        Exit Sub
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Rebuilds, for accounts whose forecast does not match the budget, the resource-1 rows of
    ''' years after Year(Id_DataBilancio), with a starting amount chained from the year before.
    ''' </summary>
    Public Sub CorreggiErroriFine(ByVal C_Progetto As Double)
        Dim i As Integer
        ' From here up to the scratch table drop, any failing statement is skipped. A DROP of an
        ' object that does not exist is one such case.
        On Error Resume Next
        ' Overspent keeps the excess of Precedente over Budget. The next statement sets
        ' still-empty values to 0, so rows without an excess pass the Overspent = 0 test in
        ' CheckControllaPinFin.
        sql = "Update previsionaleanno set Overspent = Precedente - Budget where Precedente - Budget > 0"
        cn.Execute(sql)
        sql = "Update previsionaleanno set Overspent =  0 where Overspent IS NULL"
        cn.Execute(sql)
        ' The view is dropped and created again each run, so it reflects the current
        ' Id_DataBilancio year.
        sql = " DROP VIEW ControllaPinFin1 "
        cn.Execute(sql)
        ' Groups forecast rows by proposal, account, year and dates. Prev is the full planned
        ' total, Precedente plus months plus Successivo, and BudgetC is the account's FirstBudget
        ' plus Revisions.
        sql = " CREATE VIEW ControllaPinFin1 AS ("
        sql = sql & vbCrLf & " SELECT     TOP (100) PERCENT "
        sql = sql & vbCrLf & " P.IdProposta"
        sql = sql & vbCrLf & " , progetti.TitoloBreve"
        sql = sql & vbCrLf & " , P.ANNO"
        sql = sql & vbCrLf & " , P.Mesi"
        sql = sql & vbCrLf & " , P.DataIni"
        sql = sql & vbCrLf & " , P.DataFin"
        sql = sql & vbCrLf & " , P.IdConto"
        sql = sql & vbCrLf & " , SUM(P.Budget) AS Budget"
        sql = sql & vbCrLf & " , SUM( conti.FirstBudget +  conti.Revisions) As BudgetC"
        sql = sql & vbCrLf & " , SUM(P.Precedente + P.Mese1 + P.Mese2 + P.Mese3 + P.Mese4 + P.Mese5 + P.Mese6 + P.Mese7 + P.Mese8 + P.Mese9 + P.Mese10 + P.Mese11 "
        sql = sql & vbCrLf & "                         + P.Mese12 + P.Successivo) AS Prev"
        sql = sql & vbCrLf & " , SUM(P.OverSpent) AS OverSpent"
        sql = sql & vbCrLf & " , SUM(P.Precedente) AS Precedente"
        sql = sql & vbCrLf & " , SUM(P.Successivo) AS Succ"
        sql = sql & vbCrLf & " , P.PMese"
        sql = sql & vbCrLf & " , progetti.IdDateProroga"
        sql = sql & vbCrLf & " , P.idsedecompetenza"
        sql = sql & vbCrLf & " FROM         conti INNER JOIN"
        sql = sql & vbCrLf & "                       progetti ON conti.IdProgetto = progetti.ID LEFT OUTER JOIN"
        sql = sql & vbCrLf & "                       PrevisionaleAnno AS P ON P.IdConto = conti.IdConto"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " P.IdProposta"
        sql = sql & vbCrLf & " , P.IdConto"
        sql = sql & vbCrLf & " , P.ANNO"
        sql = sql & vbCrLf & " , P.Mesi"
        sql = sql & vbCrLf & " , P.DataIni"
        sql = sql & vbCrLf & " , P.DataFin"
        sql = sql & vbCrLf & " , progetti.TitoloBreve"
        sql = sql & vbCrLf & " , conti.ContoReport"
        sql = sql & vbCrLf & " , progetti.IdDateProroga"
        sql = sql & vbCrLf & " , P.PMese"
        sql = sql & vbCrLf & " , P.idsedecompetenza"
        ' Keeps only years after the balance year, proposals above the fixed bound, and accounts
        ' with a positive budget in conti.
        sql = sql & vbCrLf & " HAVING      (P.ANNO > " & Year(Id_DataBilancio) & ")"
        sql = sql & vbCrLf & " AND P.IDProposta > 10000001"
        sql = sql & vbCrLf & " AND SUM( conti.FirstBudget +  conti.Revisions) > 0"
        sql = sql & vbCrLf & " )   "
        cn.Execute(sql)
        ' Lists the groups of ControllaPinFin1 with no overspend whose summed budget differs from
        ' the summed plan. Its IdConto values pick which accounts are rebuilt below.
        sql = " CREATE VIEW CheckControllaPinFin AS ("
        sql = sql & vbCrLf & " SELECT     TOP (100) PERCENT "
        sql = sql & vbCrLf & " TitoloBreve"
        sql = sql & vbCrLf & " ,  Sum(Budget) as Budget"
        sql = sql & vbCrLf & " ,  Sum(Prev) as Prev"
        sql = sql & vbCrLf & " , Mesi"
        sql = sql & vbCrLf & " , Anno"
        sql = sql & vbCrLf & " , DataIni"
        sql = sql & vbCrLf & " , DataFin"
        sql = sql & vbCrLf & " , IdConto"
        sql = sql & vbCrLf & " , IdProposta "
        sql = sql & vbCrLf & " FROM ControllaPinFin1"
        sql = sql & vbCrLf & " WHERE   Overspent =0"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " TitoloBreve"
        sql = sql & vbCrLf & " , Mesi"
        sql = sql & vbCrLf & " , DataIni"
        sql = sql & vbCrLf & " , DataFin"
        sql = sql & vbCrLf & " , Anno"
        sql = sql & vbCrLf & " , IdProposta"
        sql = sql & vbCrLf & " , IdConto"
        sql = sql & vbCrLf & " HAVING  (NOT (SUM(Budget) = SUM(Prev)))"
        sql = sql & vbCrLf & " )   "
        cn.Execute(sql)
        ' The NomePc suffix gives each machine its own scratch table, so a leftover from an
        ' earlier run is removed first.
        cn.Execute("DROP TABLE TmpPrevAnno" & NomePc)
        ' From here on, a failing statement jumps to L0, which logs the failed SQL text and
        ' resumes at the next statement.
        On Error GoTo L0
        sql = "CREATE TABLE TmpPrevAnno" & NomePc
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " [Id] [int] Identity (1,1)  NOT NULL"
        sql = sql & vbCrLf & " , [IdProposta] [int] NULL"
        sql = sql & vbCrLf & " , [DescrizioneAttività] [nvarchar](255) NULL"
        sql = sql & vbCrLf & " , [ANNO] [int] NULL"
        sql = sql & vbCrLf & " , [IdConto] [int] NULL"
        sql = sql & vbCrLf & " , [IdValuta] [int] NULL"
        sql = sql & vbCrLf & " , [Tasso] [decimal](18, 6) NOT NULL"
        sql = sql & vbCrLf & " , [Budget] [decimal](18, 2) NULL"
        sql = sql & vbCrLf & " , [Precedente] [decimal](18, 2) NOT NULL"
        sql = sql & vbCrLf & " , [Mese1] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [Mese2] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [Mese3] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [Mese4] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [Mese5] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [Mese6] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [Mese7] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [Mese8] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [Mese9] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [Mese10] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [Mese11] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [Mese12] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [Successivo] [decimal](18, 2)  NULL"
        sql = sql & vbCrLf & " , [IdRisorsa] [int] NULL"
        sql = sql & vbCrLf & " , [idsedecompetenza] [int] NULL"
        sql = sql & vbCrLf & " , [IdContoRec] [int] NULL"
        sql = sql & vbCrLf & " , [DataIni] [smalldatetime] NULL"
        sql = sql & vbCrLf & " , [DataFin] [smalldatetime] NULL"
        sql = sql & vbCrLf & " , [Mesi] [int] NULL"
        sql = sql & vbCrLf & " , [DataIniP] [smalldatetime] NULL"
        sql = sql & vbCrLf & " , [SiNo] [bit] NULL"
        sql = sql & vbCrLf & " , [PMese] [numeric](19, 2) NULL"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' Copies one row per proposal, year, account, currency, resource, dates and Mesi, adding
        ' up Budget and Precedente. Month columns stay NULL here, SiNo is 1 and PMese is 0.
        sql = "INSERT INTO TmpPrevAnno" & NomePc
        sql = sql & vbCrLf & "    (IdProposta"
        sql = sql & vbCrLf & "    , DescrizioneAttività"
        sql = sql & vbCrLf & "    , ANNO"
        sql = sql & vbCrLf & "    , IdConto"
        sql = sql & vbCrLf & "    , IdValuta"
        sql = sql & vbCrLf & "    , Tasso"
        sql = sql & vbCrLf & "    , Precedente"
        sql = sql & vbCrLf & "    , IdRisorsa"
        sql = sql & vbCrLf & "    , idsedecompetenza"
        sql = sql & vbCrLf & "    , Budget"
        sql = sql & vbCrLf & "    , DataIni"
        sql = sql & vbCrLf & "    , DataFin"
        sql = sql & vbCrLf & "    , Mesi"
        sql = sql & vbCrLf & "    , DataIniP"
        sql = sql & vbCrLf & "    , SiNo"
        sql = sql & vbCrLf & "    , PMese"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "     IdProposta"
        sql = sql & vbCrLf & "    , Max(DescrizioneAttività)"
        sql = sql & vbCrLf & "    , ANNO"
        sql = sql & vbCrLf & "    , IdConto"
        sql = sql & vbCrLf & "    , IdValuta"
        sql = sql & vbCrLf & "    , Max(Tasso)"
        sql = sql & vbCrLf & "    , Sum(Precedente)"
        sql = sql & vbCrLf & "    , IdRisorsa"
        sql = sql & vbCrLf & "    , Min(idsedecompetenza)"
        sql = sql & vbCrLf & "    , Sum(Budget)"
        sql = sql & vbCrLf & "    , DataIni"
        sql = sql & vbCrLf & "    , DataFin"
        sql = sql & vbCrLf & "    , Mesi"
        sql = sql & vbCrLf & "    , DataIniP"
        sql = sql & vbCrLf & "    , 1"
        sql = sql & vbCrLf & "    , 0"
        sql = sql & vbCrLf & " FROM PREVISIONALEANNO"
        ' Only accounts listed by CheckControllaPinFin are copied, and only for years after the
        ' balance year and IdRisorsa 1.
        sql = sql & vbCrLf & " where EXISTS (Select  IdConto  FROM CheckControllaPinFin  WHERE   IdConto = previsionaleanno.IdConto)"
        sql = sql & vbCrLf & " AND  ANNO > " & Year(Id_DataBilancio)
        sql = sql & vbCrLf & " AND  idRisorsa = 1"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & "     IdProposta"
        sql = sql & vbCrLf & "    , ANNO"
        sql = sql & vbCrLf & "    , IdConto"
        sql = sql & vbCrLf & "    , IdValuta"
        sql = sql & vbCrLf & "    , IdRisorsa"
        sql = sql & vbCrLf & "    , DataIni"
        sql = sql & vbCrLf & "    , DataFin"
        sql = sql & vbCrLf & "    , DataIniP"
        sql = sql & vbCrLf & "    , Mesi"

        cn.Execute(sql)

        ' This must run after the copy above and before the insert back, or the account's year
        ' would end up twice. Only rows of the account, year and IdRisorsa copied above are
        ' deleted.
        sql = "delete from Previsionaleanno where exists (Select idconto from TmpPrevAnno" & NomePc
        sql = sql & " where idconto =previsionaleanno.idconto and anno = previsionaleanno.anno and idrisorsa = previsionaleanno.idrisorsa)"
        cn.Execute(sql)
        ' Every scratch row of an account gets the smallest IdSedeCompetenza found among that
        ' account's rows, so all its years share one value.
        sql = "UPDATE TmpPrevAnno" & NomePc & " SET  IdSedecompetenza = (Select Min(IdSedeCompetenza) FROM TmpPrevAnno" & NomePc & "  where idconto = TmpPrevAnno" & NomePc & ".idconto)"
        cn.Execute(sql)
        ' Each month takes PMese, which the copy set to 0, so every month starts at 0 rather than
        ' NULL.
        For i = 1 To 12
            sql = "UPDATE TmpPrevAnno" & NomePc & " set Mese" & i & " =PMese "
            cn.Execute(sql)
        Next
        ' Months before DataIni's month in DataIni's year, and after DataFin's month in DataFin's
        ' year, are set to 0. For example, a DataIni in April of ANNO zeroes Mese1 to Mese3 of
        ' that row.
        For i = 1 To 12
            sql = "UPDATE TmpPrevAnno" & NomePc & " set Mese" & i & " =0 where  Month(DataINi) >" & i & " AND Year(DataIni) = ANNO    "
            cn.Execute(sql)
            sql = "UPDATE TmpPrevAnno" & NomePc & " set Mese" & i & " =0 where  " & i & " >  Month(DataFin) AND ANNO =Year(DataFin)      "
            cn.Execute(sql)
        Next
        ' First remainder, from the copied Precedente. The statement after the chaining step below
        ' works it out again.
        sql = "Update TmpPrevAnno" & NomePc & "  set Successivo =  Budget -  Precedente - Mese1-Mese2-Mese3-Mese4-Mese5-Mese6-Mese7-Mese8-Mese9-Mese10-Mese11-Mese12 "
        cn.Execute(sql)
        ' Precedente becomes the previous year's Precedente plus months for the same account and
        ' IdRisorsa. For example, a year Y-1 row with Precedente 300 and zero months gives the
        ' year Y row Precedente 300.
        sql = "UPDATE TmpPrevAnno" & NomePc & " set Precedente ="
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " (Precedente+Mese1+Mese2+Mese3+Mese4+Mese5+Mese6+Mese7+Mese8+Mese9+Mese10+Mese11+Mese12) As Pian "
        sql = sql & vbCrLf & " FROM TmpPrevAnno" & NomePc & " P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno = TmpPrevAnno" & NomePc & ".anno-1)"
        sql = sql & vbCrLf & " and (idconto = TmpPrevAnno" & NomePc & ".idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = TmpPrevAnno" & NomePc & ".IdRisorsa)"
        sql = sql & vbCrLf & " )"
        ' Rows with no previous-year row in the scratch table keep their copied Precedente instead
        ' of becoming NULL.
        sql = sql & vbCrLf & " WHERE NOT   "
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " (Precedente+Mese1+Mese2+Mese3+Mese4+Mese5+Mese6+Mese7+Mese8+Mese9+Mese10+Mese11+Mese12) As Pian "
        sql = sql & vbCrLf & " FROM TmpPrevAnno" & NomePc & " P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno = TmpPrevAnno" & NomePc & ".anno-1)"
        sql = sql & vbCrLf & " and (idconto = TmpPrevAnno" & NomePc & ".idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = TmpPrevAnno" & NomePc & ".IdRisorsa)"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "  IS NULL"

        cn.Execute(sql)
        ' Worked out again with the chained Precedente. Continuing the example, budget 1000 gives
        ' Successivo 700.
        sql = "Update TmpPrevAnno" & NomePc & "  set Successivo =  Budget -  Precedente - Mese1-Mese2-Mese3-Mese4-Mese5-Mese6-Mese7-Mese8-Mese9-Mese10-Mese11-Mese12"
        cn.Execute(sql)


        ' Puts the rebuilt rows back in place of the ones deleted above, with SiNo set to 1 and
        ' PMese carried over from the scratch table.
        sql = "INSERT INTO PREVISIONALEANNO"
        sql = sql & vbCrLf & "    (IdProposta"
        sql = sql & vbCrLf & "    , DescrizioneAttività"
        sql = sql & vbCrLf & "    , ANNO"
        sql = sql & vbCrLf & "    , IdConto"
        sql = sql & vbCrLf & "    , IdValuta"
        sql = sql & vbCrLf & "    , Tasso"
        sql = sql & vbCrLf & "    , Precedente"
        sql = sql & vbCrLf & "    , Mese1"
        sql = sql & vbCrLf & "    , Mese2"
        sql = sql & vbCrLf & "    , Mese3"
        sql = sql & vbCrLf & "    , Mese4"
        sql = sql & vbCrLf & "    , Mese5"
        sql = sql & vbCrLf & "    , Mese6"
        sql = sql & vbCrLf & "    , Mese7"
        sql = sql & vbCrLf & "    , Mese8"
        sql = sql & vbCrLf & "    , Mese9"
        sql = sql & vbCrLf & "    , Mese10"
        sql = sql & vbCrLf & "    , Mese11"
        sql = sql & vbCrLf & "    , Mese12"
        sql = sql & vbCrLf & "    , Successivo"
        sql = sql & vbCrLf & "    , IdRisorsa"
        sql = sql & vbCrLf & "    , idsedecompetenza"
        sql = sql & vbCrLf & "    , Budget"
        sql = sql & vbCrLf & "    , DataIni"
        sql = sql & vbCrLf & "    , DataFin"
        sql = sql & vbCrLf & "    , Mesi"
        sql = sql & vbCrLf & "    , DataIniP"
        sql = sql & vbCrLf & "    , SiNo"
        sql = sql & vbCrLf & "    , PMese"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "     IdProposta"
        sql = sql & vbCrLf & "    , DescrizioneAttività"
        sql = sql & vbCrLf & "    , ANNO"
        sql = sql & vbCrLf & "    , IdConto"
        sql = sql & vbCrLf & "    , IdValuta"
        sql = sql & vbCrLf & "    ,  Tasso"
        sql = sql & vbCrLf & "    , Precedente"
        sql = sql & vbCrLf & "    , Mese1"
        sql = sql & vbCrLf & "    , Mese2"
        sql = sql & vbCrLf & "    , Mese3"
        sql = sql & vbCrLf & "    , Mese4"
        sql = sql & vbCrLf & "    , Mese5"
        sql = sql & vbCrLf & "    , Mese6"
        sql = sql & vbCrLf & "    , Mese7"
        sql = sql & vbCrLf & "    , Mese8"
        sql = sql & vbCrLf & "    , Mese9"
        sql = sql & vbCrLf & "    , Mese10"
        sql = sql & vbCrLf & "    , Mese11"
        sql = sql & vbCrLf & "    , Mese12"
        sql = sql & vbCrLf & "    , Successivo"
        sql = sql & vbCrLf & "    , IdRisorsa"
        sql = sql & vbCrLf & "    , idsedecompetenza"
        sql = sql & vbCrLf & "    , Budget"
        sql = sql & vbCrLf & "    , DataIni"
        sql = sql & vbCrLf & "    , DataFin"
        sql = sql & vbCrLf & "    , Mesi"
        sql = sql & vbCrLf & "    , DataIniP"
        sql = sql & vbCrLf & "    , 1"
        sql = sql & vbCrLf & "    , PMese"
        sql = sql & vbCrLf & " FROM TmpPrevAnno" & NomePc
        cn.Execute(sql)
        Exit Sub
' Shared error target: it saves the SQL text that failed, and Resume Next goes on with the
' statement after it.
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Module
