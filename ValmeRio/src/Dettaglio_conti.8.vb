' Rebuilds one project's account rows in Conti from the per-machine TempConti table, then brings
' that project's budget table in line with the new accounts. AggiornaNew runs as one fixed
' sequence of SQL statements on ModuliUniversali.cn. It first looks up the report currency and the
' budget table name. It then prunes budget rows, probes existing totals to set a flag, replaces
' the project's Conti rows and fills lookup columns from GruppiCoge. Last, it adds missing budget
' rows, copies account fields into them and recalculates flagged amounts. Most statement text
' passes through VariabiliComuni.sql, which the error handler also reads. The recordset rrcd1 is
' opened and closed twice along the way. Later steps depend on columns that earlier steps fill, so
' the order of the statements matters.
Imports ADODB

Partial Friend Class Dettaglio_conti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no parameters and returns nothing. It reads VariabiliComuni.Id_Progetto,
    ''' ApriDbSede.NomePc and Identificasede.Id_SedeGlobale, and its only result is the changed
    ''' database. Several steps rely on earlier ones: the probes read data before the rebuild
    ''' changes it, and the budget insert relies on IdMastro values written just before it.
    ''' </summary>
    Private Sub AggiornaNew()


        ' This call comes before the L1 handler is installed, so an error raised inside
        ' Execute_Budget_Create is not caught by L1 and leaves this method.
        Execute_Budget_Create()

        ' From here on, any runtime error shows its message, saves the text in VariabiliComuni.sql
        ' and resumes at the next statement, so the remaining steps still run after a failed one.
        On Error GoTo L1

        ' IdValuta is the currency that the deletes, the NOT EXISTS check and the new budget rows
        ' all use; the constant 1001 tested further down is compared against this value.
        IdValuta = ValutaIdeale.F_ValutaReport(VariabiliComuni.Id_Progetto)

        ' The table name is pasted into every budget statement below and also qualifies their
        ' correlated subqueries (Nome_tabella.IdConto), so it has to be set before any of them is
        ' built.
        VariabiliComuni.Nome_tabella = VerificaEsistenzaBudget.F_TabBudget(VariabiliComuni.Id_Progetto)

        Dim Tasso_Cambio As String
        Dim Parametri As Double

        'mi procuro il tasso cambio
        Parametri = GestisciBudgetTmp.F_TassoBudget(VariabiliComuni.Id_Progetto)

        Tasso_Cambio = Parametri

        ' Falls back to a rate of 1 when the helper reports no value.
        If IsNothing.IsNt(Tasso_Cambio) Or IsDBNull(Tasso_Cambio) Then
            Tasso_Cambio = 1
        End If

        ' Removes budget rows whose IdConto has no match in Conti. This check runs against Conti
        ' as it stands before the rebuild further down, so accounts that drop out of Conti in this
        ' run are not pruned by this step until a later call.
        VariabiliComuni.sql = "delete from " & VariabiliComuni.Nome_tabella

        VariabiliComuni.sql = VariabiliComuni.sql & " where not exists (Select idconto from Conti where idconto = " & VariabiliComuni.Nome_tabella & ".idconto)"
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        ' Keeps only rows in the report currency. For example, with IdValuta 1001 every row stored
        ' under another IdValuta is deleted, which lets the later NOT EXISTS check look at a
        ' single currency.
        TblInput = "delete from " & VariabiliComuni.Nome_tabella & " where not idvaluta = " & IdValuta
        ModuliUniversali.cn.Execute(TblInput)

        'elimino quelli non esistenti nella tabella conti

        Dim gestione_aggiornamento As Boolean = True
        Dim AggiornaBudget As Boolean = True
        Dim AggiornaBudgetProposal As Boolean = False

        ' Replaces NULL Price and Quant in every Conti row, not just this project's, because SQL
        ' arithmetic with NULL yields NULL and the total below would otherwise come out NULL.
        VariabiliComuni.sql = "UPDATE CONTI SET Price =0 where Price is null"
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        VariabiliComuni.sql = "UPDATE CONTI SET Quant =0 where Quant is null"
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)


        ' Totals this project's current Conti rows before they are replaced. With GROUP BY
        ' IdProgetto, a project with no rows returns no row at all, so EOF leaves both flags at
        ' their initial values.
        VariabiliComuni.sql = " Select "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Sum(FirstBudget) as FirstBudget"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , Sum(revisions) as revisions "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , Sum(Quant+Price) as Quant "

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " from conti"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where IdProgetto=  " & VariabiliComuni.Id_Progetto
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GROUP BY IdProgetto "

        ' rrcd1 is opened and closed around each probe, because an ADODB recordset that is already
        ' open cannot be opened again.
        rrcd1.Open(VariabiliComuni.sql, ModuliUniversali.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            If Not IsNothing.IsNt(rrcd1.Fields("Revisions").Value) Then
                AggiornaBudget = False
            End If
            If IsNothing.IsNt(rrcd1.Fields("Quant").Value) Then
                AggiornaBudgetProposal = True
            End If
        End If
        rrcd1.Close()


        ' Sums eleven period columns, Budget_1_2 through Budget_2_6, leaving out Budget_1_1,
        ' across the whole budget table. Per row, the addition is NULL if any one column is NULL,
        ' and SUM skips such rows. Without GROUP BY the query always returns one row, which is
        ' NULL when the table is empty or when no row has all eleven values.
        VariabiliComuni.sql = " Select "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Sum(Budget_1_2+Budget_1_3+Budget_1_4+Budget_1_5+Budget_1_6+Budget_2_1+Budget_2_2+Budget_2_3+Budget_2_4+Budget_2_5+Budget_2_6) as BudgetDet"

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " from " & VariabiliComuni.Nome_tabella & ""
        rrcd1.Open(VariabiliComuni.sql, ModuliUniversali.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            ' A total that IsNothing.IsNt does not report as empty turns off
            ' gestione_aggiornamento, even when that total is 0. A table with one row whose eleven
            ' columns are all 0 sums to 0 and so skips the Budget_1_1 / Expenses_1_1 reset at the
            ' end. An empty table leaves the reset on.
            If Not IsNothing.IsNt(rrcd1.Fields("BudgetDet").Value) Then
                AggiornaBudget = False
                gestione_aggiornamento = False
            End If
        End If
        rrcd1.Close()

        ' Drops budget rows that carry no amounts: BudgetApproved, the five BudgetRevised columns
        ' and all twelve Budget_x_y columns must equal 0. A NULL in any of them makes its
        ' comparison unknown, so such a row is kept. Deleted rows that still match one of this
        ' project's accounts with IdMastro 8 or 4 come back as fresh zero rows from the insert
        ' further down.
        Tbloutput1 = "delete  from [" & VariabiliComuni.Nome_tabella & "]"
        Tbloutput1 = Tbloutput1 & " where "
        Tbloutput1 = Tbloutput1 & "  budgetapproved = 0  "
        Tbloutput1 = Tbloutput1 & " and  budgetrevised1 = 0  "
        Tbloutput1 = Tbloutput1 & " and  budgetrevised2 = 0  "
        Tbloutput1 = Tbloutput1 & " and  budgetrevised3 = 0  "
        Tbloutput1 = Tbloutput1 & " and  budgetrevised4 = 0  "
        Tbloutput1 = Tbloutput1 & " and  budgetrevised5 = 0  "

        Tbloutput1 = Tbloutput1 & " and budget_1_1 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_2_1 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_1_2 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_2_2 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_1_3 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_2_3 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_1_4 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_2_4 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_1_5 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_2_5 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_1_6 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_2_6 = 0  "

        ' The total above was taken before this delete, so an all-zero row removed here has
        ' already counted as a non-NULL total and turned the flag off.
        EseguiSqlComm(Tbloutput1)


        'imposto a zero i valori NULL


        ModuliUniversali.cn.Execute("UPDATE TempConti" & ApriDbSede.NomePc & "  SET IDTipoConto=0 where IDTipoConto is null")


        ' TempConti followed by the machine name is the source of the rebuilt Conti rows. Clearing
        ' its NULL IDTipoConto, Price and Quant first means the copied rows arrive with numbers in
        ' those columns.
        VariabiliComuni.sql = "UPDATE TempConti" & ApriDbSede.NomePc & " SET Price = 0 where Price is null"
        EseguiSqlComm(VariabiliComuni.sql)

        VariabiliComuni.sql = "UPDATE TempConti" & ApriDbSede.NomePc & " SET Quant = 0 where Quant is null"
        EseguiSqlComm(VariabiliComuni.sql)

        ' The DELETE and the INSERT below run as two separate Execute calls. If the INSERT fails,
        ' the handler resumes with this project's Conti rows already deleted, and every later step
        ' then works on an empty account list.
        VariabiliComuni.sql = "DELETE FROM Conti Where IdProgetto = " & VariabiliComuni.Id_Progetto
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)
        ' Columns pair with the SELECT list below by position, so adding or moving a column here
        ' needs the same change in both lists.
        VariabiliComuni.sql = " INSERT INTO   conti "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ("
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              IdConto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , BudgetEuro "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , category "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , ComodoAutoNumberSede "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , ContoReport "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , Descrizione "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , FirstBudget "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , IdAreaBil "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , IdAreaEts "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , IdBilETS "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , IdChiave "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , idgruppi "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , IdGruppiEts "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , IdGruppoCoge "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , IdMastro "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , IdProgetto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , IdQuadro "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , IdSede "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , idSedeLocale "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , IDTipoConto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , IDTitolo "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , NomeConto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , Number "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , NumeroConto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , Price "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , Quant "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , Revisions "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , Seleziona "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , SpesoEuro "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            , UnMisura "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
        ' IdConto is copied into both IdConto and ComodoAutoNumberSede. IdProgetto takes the
        ' current project id as a literal, and BudgetEuro, Seleziona and SpesoEuro start at 0.
        ' Every TempConti row is copied with no filter, so all of them become accounts of this
        ' project.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SELECT "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        IdConto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , Category "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        , IdConto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , ContoReport "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , Descrizione "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , FirstBudget "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , IdAreaBil "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , IdAreaEts "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , IdBilETS "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , IdChiave "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , idGruppi "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , IdGruppiEts "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , IdGruppoCoge "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , IdMastro "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , " & VariabiliComuni.Id_Progetto
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , IdQuadro "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , IdSede "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , idSedeLocale "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , IDTipoConto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , IDTitolo "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , NomeConto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , Number "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , NumeroConto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , Price "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , Quant "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , Revisions "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       , UnMisura "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " TempConti" & ApriDbSede.NomePc
        ' ORDER BY only sets the order in which rows are inserted; it does not change which rows
        ' are copied.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY  ContoReport "

        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        ' Limited to this project, this clears any NULL IDTipoConto still left in the freshly
        ' inserted rows.
        ModuliUniversali.cn.Execute("UPDATE Conti  SET IDTipoConto=0 where IDTipoConto is null AND (IdProgetto = " & VariabiliComuni.Id_Progetto & ")")

        ' GiveIdConto runs once the new Conti rows exist and before the GruppiCoge lookups below.
        GiveIdConto()

        'rendo uguale idecon in conti a idecon in gruppicoge
        VariabiliComuni.sql = "Update CONTI SET IdEcon= (SELECT IdEcon From GruppiCoge where idGruppo=Conti.IdGruppoCoge)"
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        'rendo uguale idsedelocale in conti a idsede della tabella identificasede
        VariabiliComuni.sql = "Update CONTI SET IdSedeLocale= " & Identificasede.Id_SedeGlobale & " WHERE IdSedelocale = 0 Or IdSedelocale Is null"
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        ' IdMastro must be set here, before the budget insert, because that insert selects
        ' accounts by IdMastro 8 or 4. An account with no GruppiCoge match ends up with NULL
        ' IdMastro and is left out of the budget.
        VariabiliComuni.sql = "update conti set idmastro = (SELECT IdMacro From GruppiCoge where idGruppo=Conti.IdGruppoCoge)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where IdProgetto = " & VariabiliComuni.Id_Progetto
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        ' The same lookup for idgruppi, again only for this project's rows.
        VariabiliComuni.sql = "update conti set idgruppi = (SELECT IdGruppi From GruppiCoge where idGruppo=Conti.IdGruppoCoge)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where IdProgetto = " & VariabiliComuni.Id_Progetto
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        ' Adds one zero-filled budget row for each of this project's accounts with IdMastro 8 or 4
        ' that has no row yet in this currency. The 53 literal zeros line up, in order, with the
        ' twelve Expenses, twelve euroexpenses, five Revision, five BudgetRevised and twelve
        ' Budget columns, then PContribution through QuotaTerzi. The column id receives the
        ' project id and IdValuta receives the report currency.
        VariabiliComuni.sql = " INSERT INTO " & VariabiliComuni.Nome_tabella & " ("
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  Expenses_1_1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Expenses_2_1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Expenses_1_2"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Expenses_2_2"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Expenses_1_3"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Expenses_2_3"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Expenses_1_4"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Expenses_2_4"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Expenses_1_5"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Expenses_2_5"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Expenses_1_6"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Expenses_2_6"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , euroexpenses_1_1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , euroexpenses_2_1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , euroexpenses_1_2"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , euroexpenses_2_2"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , euroexpenses_1_3"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , euroexpenses_2_3"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , euroexpenses_1_4"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , euroexpenses_2_4"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , euroexpenses_1_5"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , euroexpenses_2_5"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , euroexpenses_1_6"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , euroexpenses_2_6"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Revision1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Revision2"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Revision3"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Revision4"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Revision5"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , BudgetRevised1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , BudgetRevised2"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , BudgetRevised3"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , BudgetRevised4"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , BudgetRevised5"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Budget_1_1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Budget_2_1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Budget_1_2"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Budget_2_2"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Budget_1_3"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Budget_2_3"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Budget_1_4"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Budget_2_4"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Budget_1_5"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Budget_2_5"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Budget_1_6"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , Budget_2_6"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , PContribution"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , O_Contribution"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , BudgetApproved"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , BudgetProposal"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , QuotaOng"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , QuotaAltri"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , QuotaTerzi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , IdValuta "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , id "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , idconto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , nomeconto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , numeroconto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , contoreport "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , IdTipoConto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SELECT"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , " & IdValuta
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , " & VariabiliComuni.Id_Progetto
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , idconto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , nomeconto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , numeroconto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , contoreport"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , IdTipoConto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " from Conti  where "
        ' Both OR branches repeat the project filter, so only this project's accounts can be
        ' inserted.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   ((IdProgetto = " & VariabiliComuni.Id_Progetto & "  and IdMastro = 8 )"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  or (IdProgetto = " & VariabiliComuni.Id_Progetto & "  and IdMastro =  4) )"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND NOT EXISTS"
        ' NOT EXISTS keys on IdConto and IdValuta, so a second run adds no duplicates. For
        ' example, while IdValuta is 1001, an account that already has a row in 1001 gets no
        ' second row.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT IdConto FROM " & VariabiliComuni.Nome_tabella & " WHERE IdConto=Conti.idConto and IdValuta = " & IdValuta & ")"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY contoreport"

        ModuliUniversali.cn.Execute(VariabiliComuni.sql)


        ' Copies NomeConto from Conti into existing budget rows. The WHERE skips rows whose
        ' account is missing from Conti or has a NULL name, so those rows keep their stored value
        ' instead of being set to NULL.
        VariabiliComuni.sql = " UPDATE " & VariabiliComuni.Nome_tabella & " "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SET NomeConto = (SELECT NomeConto from conti Where idConto =" & VariabiliComuni.Nome_tabella & ".IdConto)"


        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE NOT  (SELECT NomeConto from conti Where idConto =" & VariabiliComuni.Nome_tabella & ".IdConto) IS NULL"

        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        ' The same guarded copy is made for NumeroConto, ContoReport and IdTipoConto in turn. Each
        ' needs its own statement because each guard tests its own column.
        VariabiliComuni.sql = " UPDATE " & VariabiliComuni.Nome_tabella & " "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SET NumeroConto = (SELECT NumeroConto from conti Where idConto =" & VariabiliComuni.Nome_tabella & ".IdConto)"


        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE NOT  (SELECT NumeroConto from conti Where idConto =" & VariabiliComuni.Nome_tabella & ".IdConto) IS NULL"

        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        VariabiliComuni.sql = " UPDATE " & VariabiliComuni.Nome_tabella & " "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SET ContoReport = (SELECT ContoReport from conti Where idConto =" & VariabiliComuni.Nome_tabella & ".IdConto)"

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE NOT  (SELECT ContoReport from conti Where idConto =" & VariabiliComuni.Nome_tabella & ".IdConto) IS NULL"
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)


        VariabiliComuni.sql = " UPDATE " & VariabiliComuni.Nome_tabella & " "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SET IdTipoConto = (SELECT IdTipoConto from conti Where idConto =" & VariabiliComuni.Nome_tabella & ".IdConto)"

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE NOT  (SELECT IdTipoConto from conti Where idConto =" & VariabiliComuni.Nome_tabella & ".IdConto) IS NULL"
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        ' A negative amount is what triggers recalculation from the account's Price * Quant; newly
        ' inserted rows hold 0 and are left alone. This first pass covers currencies above 1001.
        ' For example, a row with BudgetProposal -1, Price 12.5 and Quant 4 becomes 50.
        VariabiliComuni.sql = " UPDATE " & VariabiliComuni.Nome_tabella & " "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SET BudgetProposal = (SELECT( Price * Quant) from conti Where idConto =" & VariabiliComuni.Nome_tabella & ".IdConto)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE  BudgetProposal < 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND IdValuta > 1001"
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        ' For currency 1001 only, a negative BudgetApproved is replaced by Price * Quant,
        ' Budget_1_1 is cleared and Expenses_1_1 takes the row's BudgetProposal.
        VariabiliComuni.sql = " UPDATE " & VariabiliComuni.Nome_tabella & " "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SET BudgetApproved = (SELECT( Price * Quant) from conti Where idConto =" & VariabiliComuni.Nome_tabella & ".IdConto)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , Budget_1_1 = 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , Expenses_1_1 = BudgetProposal"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE  BudgetApproved < 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND IdValuta = 1001"
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)


        ' These two passes repeat the recalculation with no currency filter, so they also reach
        ' rows whose currency is below 1001. Rows fixed above are no longer negative unless Price
        ' * Quant is itself negative, in which case they get the same value again.
        VariabiliComuni.sql = " UPDATE " & VariabiliComuni.Nome_tabella & " "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SET BudgetProposal = (SELECT( Price * Quant) from conti Where idConto =" & VariabiliComuni.Nome_tabella & ".IdConto)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE  BudgetProposal < 0"
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        VariabiliComuni.sql = " UPDATE " & VariabiliComuni.Nome_tabella & " "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SET BudgetApproved = (SELECT( Price * Quant) from conti Where idConto =" & VariabiliComuni.Nome_tabella & ".IdConto)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , Budget_1_1 = 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , Expenses_1_1 = BudgetProposal"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE  BudgetApproved < 0"
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)

        ' Runs only while gestione_aggiornamento is still True, that is, when the eleven-column
        ' total came back empty. Both branches copy BudgetApproved into Budget_1_1 for every row
        ' in the table and differ only in Expenses_1_1. Example: a row with BudgetApproved 50 and
        ' BudgetProposal 40 ends with Budget_1_1 = 50 and Expenses_1_1 = 0 when IdValuta is 1001,
        ' or Expenses_1_1 = 40 for any other currency.
        If IdValuta = 1001 Then
            If gestione_aggiornamento = True Then
                VariabiliComuni.sql = " UPDATE " & VariabiliComuni.Nome_tabella & " "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SET Budget_1_1 = BudgetApproved"
                ModuliUniversali.cn.Execute(VariabiliComuni.sql)
                VariabiliComuni.sql = " UPDATE " & VariabiliComuni.Nome_tabella & " "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SET Expenses_1_1 = 0"
                ModuliUniversali.cn.Execute(VariabiliComuni.sql)
            End If
        Else
            If gestione_aggiornamento = True Then
                VariabiliComuni.sql = " UPDATE " & VariabiliComuni.Nome_tabella & " "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SET Budget_1_1 = BudgetApproved"
                ModuliUniversali.cn.Execute(VariabiliComuni.sql)

                VariabiliComuni.sql = " UPDATE " & VariabiliComuni.Nome_tabella & " "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " SET Expenses_1_1 = BudgetProposal"
                ModuliUniversali.cn.Execute(VariabiliComuni.sql)
            End If
        End If

        ' Because the handler resumes, execution reaches this point after errors as well. Exit Sub
        ' then keeps it from falling into L1.
        Close_rrcd()
        Exit Sub
L1:

        MsgBox(Err.Description)    ' Show error message.

        ' Saves VariabiliComuni.sql, which holds the last statement built in that field.
        ' Statements held in TblInput or Tbloutput1, or passed inline, are never stored there, so
        ' after one of those fails, the saved text is an earlier statement.
        SalvaInTxtComando(VariabiliComuni.sql)


        ' Resumes at the statement after the one that failed, so the later steps run against
        ' whatever state the failed step left behind.
        Resume Next
    End Sub


End Class
