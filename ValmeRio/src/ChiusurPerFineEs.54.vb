' Rebuilds the work table named by NomeTabellaCPr_Cr with one row per project, currency and site
' that moved the Italy credit, local credit or income account between DataInizio and DataFine. It
' then completes that table with a fixed sequence of SQL updates. Most updates read partitadoppia
' through correlated subqueries keyed on the row's own project and currency, so their order
' matters: balances are summed, NULLs become zero and empty groups are deleted, and only then are
' Saldo, SaldoE and Sel set according to CheckIntroiti. Contact and badge checks come last and can
' only clear Sel. The method finishes by converting account budgets on Conti to euro and storing,
' per row, the project's budget and its income not already matched against a credit.
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the form's date boxes and the C_Progetto and C_Sede filters, and writes its results
    ''' only into the work table, Conti and progettitermine.
    ''' </summary>
    Private Sub CaricaChiusureCPr_Cr()
        ' Without the transit account set, the form cannot be used: the warning is shown, the form
        ' closes and Return stops before any table is touched.
        If IsNt(F_IdContoTransitorio) Then
            MsgBox(S_WarnTransitorioPatr)
            Me.Close()
            Return
        End If

        ' An empty end date leaves the work table as it was, because the Delete below has not run
        ' yet.
        If IsNt(DataFine.Text) Then Exit Sub
        ' From here a statement that raises an error is skipped and the next one runs, so a
        ' failing query leaves its columns at whatever earlier steps wrote.
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor
        Dim Data As Date = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
        Me.Cursor = Cursors.AppStarting
        ' Emptying the table first lets the INSERT below create exactly one row per group. Rows
        ' from an earlier run would otherwise stay next to the new ones.
        sql = "Delete from " & NomeTabellaCPr_Cr
        cn.Execute(sql)

        Dim idcontoItalia As Double
        Dim idcontoLoco As Double
        Dim idcontoProventi As Double
        ' The three account ids are read once and pasted as literals into every query, so the
        ' INSERT, each balance update and the checks all refer to the same accounts.
        idcontoItalia = Id_ContoCreditiDonor()
        idcontoLoco = Id_ContoCreditiDonorLoco()
        idcontoProventi = Id_ContoIntroiti()


        ' The SELECT groups movements by project, currency and site without aggregating, so it
        ' yields each distinct combination once. Balances start at zero and are filled by the
        ' updates that follow.
        sql = "INSERT INTO " & NomeTabellaCPr_Cr & " ("
        sql &= vbCrLf & "   SaldoCrItalia"
        sql &= vbCrLf & "  , SaldoCrLoco"
        sql &= vbCrLf & "  , SaldoProventi"
        sql &= vbCrLf & "  , SaldoCrItaliaE"
        sql &= vbCrLf & "  , SaldoCrLocoE"
        sql &= vbCrLf & "  , SaldoProventiE"
        sql &= vbCrLf & "  , IdProgetto"
        sql &= vbCrLf & "  , IdValuta"
        sql &= vbCrLf & "  , IdSedeCompetenza"
        sql &= vbCrLf & "  , IdContoCrHq"
        sql &= vbCrLf & "  , IdContoCrLoco"
        sql &= vbCrLf & "  , IdContoPr"
        sql &= vbCrLf & ") "
        sql &= vbCrLf & "SELECT"
        sql &= vbCrLf & "   0"
        sql &= vbCrLf & "  , 0"
        sql &= vbCrLf & "  , 0"
        sql &= vbCrLf & "  , 0"
        sql &= vbCrLf & "  , 0"
        sql &= vbCrLf & "  , 0"
        sql &= vbCrLf & "  , IdProgettoRendiconto"
        sql &= vbCrLf & "  , IdValuta"
        sql &= vbCrLf & "  , IdSedeCompetenza"
        ' Each row stores the account ids themselves. The badge and contact updates filter on
        ' them, and the TipoAnagrafica and ContiBadge checks join on them.
        sql &= vbCrLf & "  ,  " & idcontoItalia
        sql &= vbCrLf & "  ,  " & idcontoLoco
        sql &= vbCrLf & "  ,  " & idcontoProventi
        sql &= vbCrLf & " from partitadoppia P"
        sql &= vbCrLf & " where "
        ' BETWEEN includes both end dates. The project and site filters below are added only when
        ' C_Progetto and C_Sede are set.
        sql &= vbCrLf & " datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        If Not IsNt(C_Progetto) Then _
            sql &= vbCrLf & " and   idprogettorendiconto = " & C_Progetto
        If Not IsNt(C_Sede) Then _
            sql &= vbCrLf & "   and idsedecompetenza=" & C_Sede
        sql &= vbCrLf & " and "
        sql &= vbCrLf & "  ((IdConto =" & idcontoItalia & ")"
        sql &= vbCrLf & "          OR   (IdConto =" & idcontoLoco & ")"
        sql &= vbCrLf & "          OR   (IdConto =" & idcontoProventi & ") "
        sql &= vbCrLf & "          ) "
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & "  IdProgettoRendiconto"
        sql &= vbCrLf & "  , IdValuta"
        sql &= vbCrLf & "  , IdSedeCompetenza"

        cn.Execute(sql)
        ProgressBar1.Visible = False

        ' The six balance updates share one shape: a correlated subquery sums the movements of one
        ' account for the row's project, currency and site within the dates. A group with no
        ' movement on that account gets NULL, which is cleared to zero further down.
        sql = "update  " & NomeTabellaCPr_Cr & " set SaldoCrItalia ="
        sql &= vbCrLf & "(Select Sum(ImportoDepositi-ImportoPrelievi) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"
        sql &= vbCrLf & "      and  ( IdSedeCompetenza = " & NomeTabellaCPr_Cr & ".IdSedeCompetenza)"
        sql &= vbCrLf & "      AND  (IdConto =" & idcontoItalia & "))"


        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set SaldoCrLoco ="
        sql &= vbCrLf & "(Select Sum(ImportoDepositi-ImportoPrelievi) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"
        sql &= vbCrLf & "      and  ( IdSedeCompetenza = " & NomeTabellaCPr_Cr & ".IdSedeCompetenza)"
        sql &= vbCrLf & "      AND  (IdConto =" & idcontoLoco & "))"

        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set SaldoProventi ="
        ' Income is summed as withdrawals minus deposits, the reverse of the credit accounts, so
        ' income and credits can be compared as positive amounts.
        sql &= vbCrLf & "(Select Sum(ImportoPrelievi-ImportoDepositi) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"
        sql &= vbCrLf & "      and  ( IdSedeCompetenza = " & NomeTabellaCPr_Cr & ".IdSedeCompetenza)"
        sql &= vbCrLf & "      AND (IdConto =" & idcontoProventi & "))"

        EseguiSqlComm(sql)
        sql = "update  " & NomeTabellaCPr_Cr & " set SaldoCrItaliaE ="
        ' The euro columns repeat the three sums on EuroDepositi and EuroPrelievi instead of the
        ' local-currency amounts.
        sql &= vbCrLf & "(Select Sum(EuroDepositi-EuroPrelievi) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"
        sql &= vbCrLf & "      and  ( IdSedeCompetenza = " & NomeTabellaCPr_Cr & ".IdSedeCompetenza)"
        sql &= vbCrLf & "      AND (IdConto =" & idcontoItalia & "))"


        EseguiSqlComm(sql)
        sql = "update  " & NomeTabellaCPr_Cr & " set SaldoCrLocoE ="
        sql &= vbCrLf & "(Select Sum(EuroDepositi-EuroPrelievi) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"
        sql &= vbCrLf & "      and  ( IdSedeCompetenza = " & NomeTabellaCPr_Cr & ".IdSedeCompetenza)"
        sql &= vbCrLf & "      AND (IdConto =" & idcontoLoco & "))"

        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set SaldoProventiE ="
        sql &= vbCrLf & "(Select Sum(EuroPrelievi-EuroDepositi) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"
        sql &= vbCrLf & "      and  ( IdSedeCompetenza = " & NomeTabellaCPr_Cr & ".IdSedeCompetenza)"
        sql &= vbCrLf & "      AND (IdConto =" & idcontoProventi & "))"


        EseguiSqlComm(sql)

        ' For IdValuta 1001 the local-currency balances are replaced with the euro ones, so from
        ' here both sets are equal on those rows.
        sql = "update  " & NomeTabellaCPr_Cr & " set "
        sql &= vbCrLf & " SaldoCrItalia=SaldoCrItaliaE"
        sql &= vbCrLf & ", SaldoCrLoco=SaldoCrLocoE"
        sql &= vbCrLf & ", SaldoProventi=SaldoProventiE"
        sql &= vbCrLf & "      where   ( IdValuta = 1001)"


        EseguiSqlComm(sql)

        'loco

        sql = "update  " & NomeTabellaCPr_Cr & " set Loco =1 "
        ' Loco is decided in four ordered steps. First it becomes 1 if any movement of the three
        ' accounts in the date range, for the row's project and currency, has Loco = 1. Site is
        ' not matched here.
        sql &= vbCrLf & "WHERE EXISTS (Select Loco  from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"
        sql &= vbCrLf & "      AND ((IdConto =" & idcontoLoco & ") "
        sql &= vbCrLf & "           OR (IdConto =" & idcontoItalia & ")"
        sql &= vbCrLf & "           OR (IdConto =" & idcontoProventi & "))"
        sql &= vbCrLf & "      AND Loco = 1)"
        EseguiSqlComm(sql)

        ' Rows still NULL take IncLoco from their project, and any left NULL after that become 0.
        ' Each of these steps fills only NULL, so an earlier answer is kept.
        sql = "update  " & NomeTabellaCPr_Cr & " set Loco ="
        sql &= vbCrLf & "(Select IncLoco from Progetti P"
        sql &= vbCrLf & "      where  id  = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & " where Loco IS NULL  "

        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set Loco =0  where Loco IS NULL  "

        EseguiSqlComm(sql)

        ' This last step overrides the others: a positive local credit in either currency sets
        ' Loco to 1, even where the project's setting gave 0.
        sql = "update  " & NomeTabellaCPr_Cr & " set Loco =1"
        sql &= vbCrLf & " where SaldoCrLocoE > 0  or SaldoCrLoco > 0"

        EseguiSqlComm(sql)

        'end loco

        'badge italia


        sql = "update  " & NomeTabellaCPr_Cr & " set BadgeCrI ="
        ' The badge and contact columns take the highest value among the account's movements for
        ' the row's project and currency, ignoring site. The WHERE on the account id matches each
        ' row the INSERT created, since each carries the same ids.
        sql &= vbCrLf & "(Select Max(Badge) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"
        sql &= vbCrLf & "      and NOT ( Badge Is NULL)"
        sql &= vbCrLf & "      AND (IdConto =" & idcontoItalia & "))"
        sql &= vbCrLf & "where IdContoCrHq = " & idcontoItalia
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set BadgeCrL ="
        sql &= vbCrLf & "(Select Max(Badge) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"

        sql &= vbCrLf & "      AND (IdConto =" & idcontoLoco & "))"
        sql &= vbCrLf & "where IdContoCrLoco =" & idcontoLoco

        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set BadgeD ="
        sql &= vbCrLf & "(Select Max(Badge) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"
        sql &= vbCrLf & "      and NOT ( Badge Is NULL)"
        sql &= vbCrLf & "      AND (IdConto =" & idcontoProventi & "))"
        sql &= vbCrLf & "where IdContoPr =" & idcontoProventi

        EseguiSqlComm(sql)

        ' IdContatto also uses Max. A group with no contact gets NULL, which is turned into 0
        ' below so the later checks can test for 0.
        sql = "update  " & NomeTabellaCPr_Cr & " set IdContattoCrHq ="
        sql &= vbCrLf & "(Select Max(IdContatto) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"
        sql &= vbCrLf & "      AND (IdConto =" & idcontoItalia & "))"
        sql &= vbCrLf & "where IdContoCrHq = " & idcontoItalia
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set IdContattoCrLoco ="
        sql &= vbCrLf & "(Select Max(IdContatto) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"

        sql &= vbCrLf & "      AND (IdConto =" & idcontoLoco & "))"
        sql &= vbCrLf & "where IdContoCrLoco =" & idcontoLoco

        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set IdContattoPr ="
        sql &= vbCrLf & "(Select Max(IdContatto) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "          datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql &= vbCrLf & "      and  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and  ( IdValuta = " & NomeTabellaCPr_Cr & ".IdValuta)"

        sql &= vbCrLf & "      AND (IdConto =" & idcontoProventi & "))"
        sql &= vbCrLf & "where IdContoPr =" & idcontoProventi

        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set IdContattoCrHq = 0 where IdContattoCrHq IS NULL"
        EseguiSqlComm(sql)
        sql = "update  " & NomeTabellaCPr_Cr & " set IdContattoCrLoco = 0 where IdContattoCrLoco IS NULL"
        EseguiSqlComm(sql)
        sql = "update  " & NomeTabellaCPr_Cr & " set IdContattoPr = 0 where IdContattoPr IS NULL"
        EseguiSqlComm(sql)

        ' Zeroing NULL balances is needed before any arithmetic: in SQL a NULL operand makes a sum
        ' or comparison NULL, so such rows would be neither deleted nor selected.
        sql = "update  " & NomeTabellaCPr_Cr & " set SaldoCrItalia =0 WHERE SaldoCrItalia IS NULL"

        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set SaldoCrLoco =0 WHERE SaldoCrLoco IS NULL"

        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set SaldoProventi =0 WHERE SaldoProventi IS NULL"

        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set SaldoCrItaliaE =0 WHERE SaldoCrItaliaE IS NULL"

        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set SaldoCrLocoE =0 WHERE SaldoCrLocoE IS NULL"

        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set SaldoProventiE =0 WHERE SaldoProventiE IS NULL"

        EseguiSqlComm(sql)
        sql = "UPDATE " & NomeTabellaCPr_Cr & " Set Sel = 1 "
        sql &= vbCrLf & " WHERE  SaldoCrItalia+ SaldoCrLoco-SaldoProventi =0"
        sql &= vbCrLf & " AND SaldoCrItaliaE+ SaldoCrLocoE- SaldoProventiE=0"

        EseguiSqlComm(sql)

        ' Groups whose movements cancel out on all three accounts, in both currencies, are
        ' removed.
        sql = "delete from " & NomeTabellaCPr_Cr & " where"
        sql &= vbCrLf & "   SaldoCrItalia=0"
        sql &= vbCrLf & "  AND SaldoCrLoco=0"
        sql &= vbCrLf & "  AND SaldoProventi=0"
        sql &= vbCrLf & "  AND SaldoCrItaliaE=0"
        sql &= vbCrLf & "  AND SaldoCrLocoE=0"
        sql &= vbCrLf & "  AND SaldoProventiE=0"

        EseguiSqlComm(sql)

        ' Saldo, SaldoE and Sel are reset on every row so each branch below starts from the same
        ' state.
        sql = "update  " & NomeTabellaCPr_Cr & " set Saldo=0, SaldoE=0, Sel=0"

        EseguiSqlComm(sql)

        ' With CheckIntroiti ticked, the balance is the smaller of income and total credits. For
        ' example, income 800 against credits 300 and 200 gives Saldo 500, while income 400
        ' against the same credits gives 400.
        If CheckIntroiti.CheckState = CheckState.Checked Then
            sql = "update  " & NomeTabellaCPr_Cr & " set Saldo=SaldoProventi WHERE SaldoProventi <=SaldoCrItalia +SaldoCrLoco"
            EseguiSqlComm(sql)
            sql = "update  " & NomeTabellaCPr_Cr & " set SaldoE= SaldoProventiE WHERE SaldoProventiE <=SaldoCrItaliaE +SaldoCrLocoE"
            EseguiSqlComm(sql)
            sql = "update  " & NomeTabellaCPr_Cr & " set Saldo=SaldoCrItalia +SaldoCrLoco WHERE SaldoProventi >SaldoCrItalia +SaldoCrLoco"
            EseguiSqlComm(sql)
            sql = "update  " & NomeTabellaCPr_Cr & " set SaldoE= SaldoCrItaliaE +SaldoCrLocoE WHERE SaldoProventiE >SaldoCrItaliaE +SaldoCrLocoE"
            EseguiSqlComm(sql)
            ' The two ticks are narrowed by the statement after them. A row ends selected only
            ' with Saldo above 0, SaldoProventiE above 0 and IdProgetto other than 10000001.
            sql = "update  " & NomeTabellaCPr_Cr & " set Sel=1 WHERE Saldo > 0"
            EseguiSqlComm(sql)
            sql = "update  " & NomeTabellaCPr_Cr & " set Sel=1 WHERE  SaldoProventiE > 0"
            EseguiSqlComm(sql)
            sql = "update  " & NomeTabellaCPr_Cr & " set Sel=0 WHERE Saldo  <=0 OR SaldoProventiE <=0 Or IdProgetto = 10000001"
            EseguiSqlComm(sql)
        Else
            ' When unticked, Saldo is what remains of the credits after income: 300 + 200 - 500
            ' gives 0. A row is selected when either its local or its euro remainder is 0.
            sql = "update  " & NomeTabellaCPr_Cr & " set Saldo=(SaldoCrItalia+SaldoCrLoco- SaldoProventi)"
            EseguiSqlComm(sql)
            sql = "update  " & NomeTabellaCPr_Cr & " set SaldoE=(SaldoCrItaliaE+SaldoCrLocoE- SaldoProventiE)"
            EseguiSqlComm(sql)
            sql = "update  " & NomeTabellaCPr_Cr & " set Sel=1 WHERE Saldo =0"
            EseguiSqlComm(sql)
            sql = "update  " & NomeTabellaCPr_Cr & " set Sel=1 WHERE SaldoE=0"
            EseguiSqlComm(sql)
        End If

        'badge italia
        sql = "update  " & NomeTabellaCPr_Cr & " set Sel=0 WHERE IdContattoCrHq =0 AND SaldoCrItaliaE <> 0 and EXISTS"
        ' These checks run after Sel is set and can only clear it. A row loses its tick when its
        ' Italy credit account is in TipoAnagrafica with no contact found, or in ContiBadge with
        ' no badge, while it has a euro credit.
        sql &= vbCrLf & " (SELECT IdConto From TipoAnagrafica where idConto = " & NomeTabellaCPr_Cr & ".IdContoCrHq)"
        EseguiSqlComm(sql)
        sql = "update  " & NomeTabellaCPr_Cr & " set Sel=0 WHERE BadgeCrI IS Null AND SaldoCrItaliaE <> 0 and EXISTS"
        sql &= vbCrLf & "( SELECT IdConto From ContiBadge where idConto = " & NomeTabellaCPr_Cr & ".IdContoCrHq)"
        EseguiSqlComm(sql)

        'badge loco

        sql = "update  " & NomeTabellaCPr_Cr & " set Sel=0 WHERE IdContattoCrLoco =0 AND SaldoCrLocoE <> 0 and EXISTS"
        ' The local credit account gets the same two checks, tested against SaldoCrLocoE.
        sql &= vbCrLf & " (SELECT IdConto From TipoAnagrafica where idConto = " & NomeTabellaCPr_Cr & ".IdContoCrLoco)"
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set Sel=0 WHERE BadgeCrL IS Null AND SaldoCrLocoE <> 0  and EXISTS"
        sql &= vbCrLf & " (SELECT IdConto From ContiBadge where idConto = " & NomeTabellaCPr_Cr & ".IdContoCrLoco)"
        EseguiSqlComm(sql)

        'badge proventi

        sql = "update  " & NomeTabellaCPr_Cr & " set Sel=0 WHERE IdContattoPr =0  and EXISTS"
        ' The income account is checked with no condition on its balances, so a missing contact or
        ' badge clears Sel even when income is zero.
        sql &= vbCrLf & " (SELECT IdConto From TipoAnagrafica where idConto = " & NomeTabellaCPr_Cr & ".IdContoPr)"
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " set Sel=0 WHERE BadgeD IS Null and EXISTS"
        sql &= vbCrLf & " (SELECT IdConto From ContiBadge where idConto = " & NomeTabellaCPr_Cr & ".IdContoPr)"
        EseguiSqlComm(sql)


        '*****************budget*

        sql = "Update progettitermine Set TassoBudget = 1"
        ' Projects whose report currency is 1001 get a budget rate of 1. Only the project
        ' Id_Progetto is changed.
        sql &= vbCrLf & "WHERE(SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id) = 1001"
        sql &= vbCrLf & " And id = " & Id_Progetto
        cn.Execute(sql)

        ' NULL budgets and revisions become 0 so that their sum below is not NULL.
        sql = " Update Conti  set FirstBudget = 0 WHERE FirstBudget IS NULL"
        cn.Execute(sql)

        sql = " Update Conti  set Revisions = 0 WHERE Revisions IS NULL"
        cn.Execute(sql)

        ' BudgetEuro divides budget plus revisions by the project's rate, e.g. (1000 + 200) / 1.2
        ' = 1000. Accounts of projects without a rate are skipped here and set to 0 next.
        sql = " Update Conti  set BudgetEuro = (conti.FirstBudget + conti.Revisions)/(SELECT TassoBudget From progettitermine where ID = Conti.IdProgetto)"
        sql &= vbCrLf & " where not (SELECT TassoBudget From progettitermine where ID = Conti.IdProgetto) IS NULL"
        EseguiSqlComm(sql)

        sql = " Update Conti  set BudgetEuro = 0 WHERE BudgetEuro IS NULL"

        EseguiSqlComm(sql)

        ' Budget sums all of the project's Conti rows, with no limit by currency or site. A
        ' project with no Conti rows gets NULL.
        sql = "update  " & NomeTabellaCPr_Cr & " set Budget ="
        sql &= vbCrLf & "(Select Sum(BudgetEuro) from Conti P Where IdProgetto =" & NomeTabellaCPr_Cr & ".idprogetto ) "

        EseguiSqlComm(sql)

        ' Introiti counts euro income on the income account from DataInizio onward, with no end
        ' date. A movement is left out when its transaction, matched on NumeroTransazione and
        ' idsede in the NomeContabilità table, also posts to either credit account.
        sql = "update  " & NomeTabellaCPr_Cr & " set Introiti ="
        sql &= vbCrLf & "(Select Sum(EuroPrelievi-EuroDepositi) from partitadoppia P"
        sql &= vbCrLf & "      where "
        sql &= vbCrLf & "      datatransazione >= " & StringaData(DataInizio.Text)
        sql &= vbCrLf & "    AND  (idprogettorendiconto = " & NomeTabellaCPr_Cr & ".IdProgetto)"
        sql &= vbCrLf & "      and (NOT EXISTS"
        sql &= vbCrLf & "              (SELECT  numerotransazione FROM   " & NomeContabilità & " AS B "
        sql &= vbCrLf & "                  WHERE"
        sql &= vbCrLf & "                  (B.NumeroTransazione =  P.NumeroTransazione and B.idsede =  P.idsede)"
        sql &= vbCrLf & "                   and ( "
        sql &= vbCrLf & "                           (B.IdConto =" & idcontoItalia & ")"
        sql &= vbCrLf & "                          OR (b.IdConto =" & idcontoLoco & "))"
        sql &= vbCrLf & "              ))  "
        sql &= vbCrLf & "      AND (IdConto =" & idcontoProventi & ")"
        sql &= vbCrLf & ")"
        EseguiSqlComm(sql)

        ' This line runs even after failed statements, because errors are being skipped, so the
        ' wait cursor set above is cleared.
        Me.Cursor = Cursors.Default

    End Sub
End Class
