' Rebuilds a working table, whose name is held in NomeTabellaUFC, with one row per currency,
' reporting project and competence site, holding exchange-difference figures for the period from
' DataInizio to DataFine, then shows their totals in labels. The routine clears the table, seeds
' its rows from partitadoppia, fills each amount column with a correlated UPDATE keyed on the
' row's three keys, sets empty sums to zero, deletes rows with nothing to report, derives the
' computed columns, and finally reads column sums back through the shared recordset rrcd1. All
' statements pass through the shared sql string and connection cn. The optional filters
' C_Progetto, C_Sede, C_valuta and C_ContoF shape only the seeding step. The steps must run in
' their written order, because the zero-fill must come before the subtraction and the deletes that
' compare against 0.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every later UPDATE and SELECT acts on the rows the INSERT creates. A group that is not
    ''' seeded there never gets figures, however many postings it has.
    ''' </summary>
    Private Sub CaricaGestioneFdoDC()
        ' When IsNt(DataFine.Text) is true, the routine returns before touching the cursor, the
        ' table or the labels, so the previous run's results stay on screen.
        If IsNt(DataFine.Text) Then Exit Sub
        ' Until the handler is set further down, an error in the date conversion or in clearing
        ' the table is passed over without a message, and processing goes on.
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        Dim Fine As Date
        ' Fine is rebuilt from the day, month and year of the text, so it holds a date with no
        ' time part even when the text carries one.
        Fine = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.Day(DataFine.Text))
        Cursor = Cursors.AppStarting
        ' Emptying the table first means each run starts from no rows, and no figures survive from
        ' an earlier period.
        sql = "Delete from " & NomeTabellaUFC
        cn.Execute(sql)

        On Error GoTo Errore
        ' The INSERT seeds only the keys and account ids. TassoRif, DiffCambiNonReal,
        ' AperturaFondo, VariazioneFondo, DiffCambioEsercizio and TassoC are not in the list, so
        ' they start from the table's defaults until the UPDATEs below set them.
        sql = "INSERT INTO " & NomeTabellaUFC & " (" _
             & vbCrLf & "    IdValuta " _
             & vbCrLf & " ,  Debiti" _
             & vbCrLf & " ,  DebitiE" _
             & vbCrLf & " ,  Crediti " _
             & vbCrLf & " ,  CreditiE " _
             & vbCrLf & " ,  OneriDiffCambio " _
             & vbCrLf & " ,  ProventiDiffCambio " _
             & vbCrLf & " ,  FondoDiffCambio " _
             & vbCrLf & " ,  SaldoGiroconto " _
             & vbCrLf & " ,  Sel  " _
             & vbCrLf & " ,  IdProgetto " _
             & vbCrLf & " ,  IDContoO " _
             & vbCrLf & " ,  IDContoP " _
             & vbCrLf & " ,  IDContoFA " _
             & vbCrLf & " ,  IDContoFP " _
             & vbCrLf & " ,  idprogettorendiconto " _
             & vbCrLf & " ,  IdSedeCompetenza" _
             & vbCrLf & ") "
        ' Values are matched to the column list by position. After IdValuta come ten zeros, for
        ' Debiti through IdProgetto. IDContoO then gets Id_contoSpravvRischiCambioP, IDContoP gets
        ' Id_contoSpravvRischiCambioA, IDContoFA gets Id_contoRischiCambioNReal, and IDContoFP
        ' gets Id_contoFdoRischiCambioP.
        sql = sql _
                  & vbCrLf & "SELECT" _
                  & vbCrLf & "    IdValuta " _
                  & vbCrLf & " ,  0" _
                  & vbCrLf & " ,  0" _
                  & vbCrLf & " ,  0" _
                  & vbCrLf & " ,  0" _
                  & vbCrLf & " ,  0" _
                  & vbCrLf & " ,  0" _
                  & vbCrLf & " ,  0 " _
                  & vbCrLf & " ,  0" _
                  & vbCrLf & " ,  0  " _
                  & vbCrLf & " ,  0 " _
                  & vbCrLf & " , " & Id_contoSpravvRischiCambioP() _
                  & vbCrLf & " , " & Id_contoSpravvRischiCambioA() _
                  & vbCrLf & " , " & Id_contoRischiCambioNReal() _
                  & vbCrLf & " , " & Id_contoFdoRischiCambioP() _
                  & vbCrLf & " ,  idprogettorendiconto " _
                  & vbCrLf & " ,  IdSedeCompetenza" _
                  & vbCrLf & " from partitadoppia  "


        Val_Data = DateSerial(Year(Fine), Microsoft.VisualBasic.Month(Fine), Microsoft.VisualBasic.Day(Fine))

        ' BETWEEN includes both ends, so postings dated exactly on the start or end day are
        ' counted. The start is passed as the raw text box value and the end as the rebuilt Date.
        sql = sql & vbCrLf & " where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(Fine)
        ' Postings with IdValuta 1001 never produce a table row, so that currency gets no figures.
        sql = sql & vbCrLf & " and NOT (idValuta = 1001 )"

        ' A posting seeds its group either when it sits on one of the four exchange accounts, or
        ' when the EXISTS test below finds a debt or credit posting with the same project, site
        ' and currency.
        sql = sql & vbCrLf & " and (" _
         & vbCrLf & "          (IdConto = " & Id_contoRischiCambioNReal() _
         & vbCrLf & "              OR IdConto =" & Id_contoFdoRischiCambioP() _
         & vbCrLf & "              OR IdConto =" & Id_contoSpravvRischiCambioP() _
         & vbCrLf & "              OR IdConto =" & Id_contoSpravvRischiCambioA() _
         & vbCrLf & "      )"

        sql = sql & vbCrLf & " OR EXISTS (Select idprogettorendiconto From partitadoppia PP Inner JOIN GruppiCoge GC on PP.IdGruppo=GC.IdGruppo"
        ' SQL's AND binds tighter than OR, so each (IDMacro = n) And (IdGruppi …) pair acts as one
        ' test. The outer parentheses keep the whole set together before the correlation
        ' conditions are ANDed on.
        sql = sql & vbCrLf & "              and ((IDMacro = 3) And (IdGruppi = N'C.II.5.02.3')"
        sql = sql & vbCrLf & "              OR (IDMacro = 3) And (IdGruppi Like N'C.IV%')"
        sql = sql & vbCrLf & "              OR (IDMacro = 3) And (IdGruppi Like N'C.II.5.I%')"
        sql = sql & vbCrLf & "              OR (IDMacro = 2) And (IdGruppi Like N'D.%'))"
        ' The unqualified names bind to the subquery's own tables, so these lines compare PP with
        ' the outer partitadoppia row. The subquery has no date condition, so a matching posting
        ' from any period qualifies the group.
        sql = sql & vbCrLf & "              AND idprogettorendiconto = partitadoppia.idprogettorendiconto "
        sql = sql & vbCrLf & "              AND IdSedeCompetenza = partitadoppia.IdSedeCompetenza"
        sql = sql & vbCrLf & "              AND IdValuta = partitadoppia.IdValuta"
        sql = sql & vbCrLf & "              )"

        ' This closes the OR group, so the optional filters below narrow both alternatives alike.
        sql = sql & vbCrLf & " )"
        ' Each filter is added only when IsNt reports a value. The value goes into the SQL text as
        ' it stands, so it must already form a valid numeric literal.
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto
            sql = sql & vbCrLf & " )"
        End If

        If IsNt(C_Sede) = False Then

            sql = sql & vbCrLf & " and (idsedecompetenza=" & C_Sede
            sql = sql & vbCrLf & " )"
        End If

        If IsNt(C_valuta) = False Then
            sql = sql & vbCrLf & " and (idvaluta=" & C_valuta
            sql = sql & vbCrLf & " )"
        End If

        ' C_ContoF is qualified with partitadoppia because the subquery above also has an IdConto.
        ' A posting must then match this account as well as the OR group.
        If IsNt(C_ContoF) = False Then
            sql = sql & vbCrLf & " and (partitadoppia.idconto=" & C_ContoF & " )"
        End If
        ' Grouping collapses duplicates. Three qualifying postings with the same currency, project
        ' and site seed a single row.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & "    IdValuta "
        sql = sql & vbCrLf & " ,  idprogettorendiconto "
        sql = sql & vbCrLf & " ,  IdSedeCompetenza"

        cn.Execute(sql)

        ProgressBar1.Visible = False
        'Debiti
        sql = "UPDATE  " & NomeTabellaUFC & "  SET Debiti =   " _
        & vbCrLf & "  (Select Sum(importoPrelievi-ImportoDepositi) From partitadoppia PP Inner JOIN GruppiCoge GC on PP.IdGruppo=GC.IdGruppo" _
              & vbCrLf & "              where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(Fine)
        ' Debiti is withdrawals minus deposits in the original currency, over macro-2 groups
        ' starting with D. For example, withdrawals of 500 and deposits of 200 give 300. When no
        ' posting matches, Sum yields NULL, which the zero-fill further down replaces.
        sql = sql & vbCrLf & "              and ("
        sql = sql & vbCrLf & "               (IDMacro = 2) And (IdGruppi Like N'D.%')"
        sql = sql & vbCrLf & "              )"
        ' Columns prefixed with NomeTabellaUFC refer to the row being updated, so the subquery is
        ' evaluated separately for each table row.
        sql = sql _
        & vbCrLf & "              AND idprogettorendiconto = " & NomeTabellaUFC & ".idprogettorendiconto " _
        & vbCrLf & "              AND IdValuta = " & NomeTabellaUFC & ".IdValuta" _
        & vbCrLf & "              AND IdSedeCompetenza = " & NomeTabellaUFC & ".IdSedeCompetenza" _
         & vbCrLf & "              )"

        cn.Execute(sql)

        'Debiti Euro
        sql = "UPDATE  " & NomeTabellaUFC & "  SET DebitiE =   " _
        & vbCrLf & "  (Select Sum(EuroPrelievi-EuroDepositi)  From partitadoppia PP Inner JOIN GruppiCoge GC on PP.IdGruppo=GC.IdGruppo" _
              & vbCrLf & "              where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(Fine)
        ' This is the same selection as Debiti, using the euro amounts, so DebitiE lines up row by
        ' row with Debiti.
        sql = sql & vbCrLf & "              and ("
        sql = sql & vbCrLf & "               (IDMacro = 2) And (IdGruppi Like N'D.%')"
        sql = sql & vbCrLf & "              )"
        sql = sql _
        & vbCrLf & "              AND idprogettorendiconto = " & NomeTabellaUFC & ".idprogettorendiconto " _
        & vbCrLf & "              AND IdValuta = " & NomeTabellaUFC & ".IdValuta" _
        & vbCrLf & "              AND IdSedeCompetenza = " & NomeTabellaUFC & ".IdSedeCompetenza" _
         & vbCrLf & "              )"
        cn.Execute(sql)


        'Crediti
        sql = "UPDATE  " & NomeTabellaUFC & "  SET Crediti =   " _
        & vbCrLf & "  (Select Sum(ImportoDepositi-importoPrelievi) From partitadoppia PP Inner JOIN GruppiCoge GC on PP.IdGruppo=GC.IdGruppo" _
              & vbCrLf & "              where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(Fine)

        ' Crediti uses the opposite sign, deposits minus withdrawals, over the three macro-3 group
        ' patterns that the seeding EXISTS test also accepts.
        sql = sql & vbCrLf & "              and ("
        sql = sql & vbCrLf & "              (IDMacro = 3) And (IdGruppi = N'C.II.5.02.3')"
        sql = sql & vbCrLf & "              OR (IDMacro = 3) And (IdGruppi Like N'C.IV%')"
        sql = sql & vbCrLf & "              OR (IDMacro = 3) And (IdGruppi Like N'C.II.5.I%')"
        sql = sql & vbCrLf & "              )"

        sql = sql _
       & vbCrLf & "              AND idprogettorendiconto = " & NomeTabellaUFC & ".idprogettorendiconto " _
       & vbCrLf & "              AND IdValuta = " & NomeTabellaUFC & ".IdValuta" _
       & vbCrLf & "              AND IdSedeCompetenza = " & NomeTabellaUFC & ".IdSedeCompetenza" _
         & vbCrLf & "              )"
        cn.Execute(sql)
        'Crediti Euro
        sql = "UPDATE  " & NomeTabellaUFC & "  SET CreditiE =   " _
            & vbCrLf & "  (Select Sum(EuroDepositi-EuroPrelievi) From partitadoppia PP Inner JOIN GruppiCoge GC on PP.IdGruppo=GC.IdGruppo" _
              & vbCrLf & "              where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(Fine)

        ' This is the euro counterpart of Crediti, using the same groups and sign.
        sql = sql & vbCrLf & "              and ("
        sql = sql & vbCrLf & "              (IDMacro = 3) And (IdGruppi = N'C.II.5.02.3')"
        sql = sql & vbCrLf & "              OR (IDMacro = 3) And (IdGruppi Like N'C.IV%')"
        sql = sql & vbCrLf & "              OR (IDMacro = 3) And (IdGruppi Like N'C.II.5.I%')"
        sql = sql & vbCrLf & "              )"


        sql = sql _
         & vbCrLf & "              AND idprogettorendiconto = " & NomeTabellaUFC & ".idprogettorendiconto " _
         & vbCrLf & "              AND IdValuta = " & NomeTabellaUFC & ".IdValuta" _
         & vbCrLf & "              AND IdSedeCompetenza = " & NomeTabellaUFC & ".IdSedeCompetenza" _
         & vbCrLf & "              )"

        cn.Execute(sql)
        'Tasso di Rif
        sql = "UPDATE  " & NomeTabellaUFC & "  SET TassoRif =   " _
            & vbCrLf & "  (Select Min(Tasso) From "
        ' CheckBox4 chooses which rate table is read. Only rates whose Inizio and Fine both equal
        ' the end date match. When none do, TassoRif stays NULL, because it is not part of the
        ' zero-fill below.
        If CheckBox4.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " CambiUIC"
        Else
            sql = sql & vbCrLf & " CambiInfoEuro"
        End If
        sql = sql & vbCrLf & "    where   Fine  = " & StringaData(Fine)
        sql = sql & vbCrLf & "    AND   Inizio  = " & StringaData(Fine)
        sql = sql & vbCrLf & "    And IsoValuta = (SELECT Descrizione from Valute where id=" & NomeTabellaUFC & ".IdValuta)"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        'Oneri Dir Cambio
        sql = "UPDATE  " & NomeTabellaUFC & "  SET OneriDiffCambio =   " _
            & vbCrLf & "(Select Sum(EuroDepositi-EuroPrelievi)"
        ' OneriDiffCambio is euro deposits minus withdrawals on the Id_contoSpravvRischiCambioP
        ' and Id_contoDiffCambioP accounts. The sum is matched only on the row's keys and the
        ' period, so C_ContoF does not limit it.
        sql = sql & vbCrLf & " FROM PartitaDoppia"
        sql = sql & vbCrLf & " where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(Fine)
        sql = sql & vbCrLf & " and (IdProgettoRendiconto = " & NomeTabellaUFC & ".idprogettorendiconto)"
        sql = sql & vbCrLf & " and (IdValuta = " & NomeTabellaUFC & ".idValuta)"
        sql = sql & vbCrLf & " AND IdSedeCompetenza = " & NomeTabellaUFC & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & "          idconto =" & Id_contoSpravvRischiCambioP()
        sql = sql & vbCrLf & "          OR idconto =" & Id_contoDiffCambioP()
        sql = sql & vbCrLf & " ))"
        cn.Execute(sql)

        'DiffCambiNonReal 
        sql = "UPDATE  " & NomeTabellaUFC & "  SET DiffCambiNonReal =   " _
            & vbCrLf & "(Select Sum(EuroDepositi-EuroPrelievi)"
        ' DiffCambiNonReal is euro deposits minus withdrawals on the Id_contoRischiCambioNReal
        ' account alone.
        sql = sql & vbCrLf & " FROM PartitaDoppia"
        sql = sql & vbCrLf & " where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(Fine)
        sql = sql & vbCrLf & " and (IdProgettoRendiconto = " & NomeTabellaUFC & ".idprogettorendiconto)"
        sql = sql & vbCrLf & " and (IdValuta = " & NomeTabellaUFC & ".idValuta)"
        sql = sql & vbCrLf & " AND IdSedeCompetenza = " & NomeTabellaUFC & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & "      IdConto = " & Id_contoRischiCambioNReal()
        sql = sql & vbCrLf & " ))"
        cn.Execute(sql)


        'ProventiDiffCambio
        sql = "UPDATE  " & NomeTabellaUFC & "  SET ProventiDiffCambio =   " _
            & vbCrLf & "(Select Sum(EuroPrelievi-EuroDepositi)"
        ' ProventiDiffCambio uses the reverse sign, withdrawals minus deposits. For example,
        ' withdrawals of 80 and deposits of 30 give 50.
        sql = sql & vbCrLf & " FROM PartitaDoppia"
        sql = sql & vbCrLf & " where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(Fine)
        sql = sql & vbCrLf & " and (IdProgettoRendiconto = " & NomeTabellaUFC & ".idprogettorendiconto)"
        sql = sql & vbCrLf & " and (IdValuta = " & NomeTabellaUFC & ".idValuta)"
        sql = sql & vbCrLf & " AND IdSedeCompetenza = " & NomeTabellaUFC & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & "          idconto =" & Id_contoSpravvRischiCambioA()
        sql = sql & vbCrLf & "          or idconto =" & Id_contoDiffCambioA()
        sql = sql & vbCrLf & " ))"
        cn.Execute(sql)

        'FondoDiffCambio
        sql = "UPDATE  " & NomeTabellaUFC & "  SET FondoDiffCambio =   " _
            & vbCrLf & "(Select Sum(EuroPrelievi-EuroDepositi)"
        ' FondoDiffCambio covers every posting on the Id_contoFdoRischiCambioP account in the
        ' period. AperturaFondo and VariazioneFondo below split these same postings in two.
        sql = sql & vbCrLf & " FROM PartitaDoppia"
        sql = sql & vbCrLf & " where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(Fine)
        sql = sql & vbCrLf & " and (IdProgettoRendiconto = " & NomeTabellaUFC & ".idprogettorendiconto)"
        sql = sql & vbCrLf & " and (IdValuta = " & NomeTabellaUFC & ".idValuta)"
        sql = sql & vbCrLf & " AND IdSedeCompetenza = " & NomeTabellaUFC & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " IdConto =" & Id_contoFdoRischiCambioP()
        sql = sql & vbCrLf & " ))"
        cn.Execute(sql)
        sql = sql & vbCrLf & " ,  [AperturaFondo] [Decimal] (18,2)  NULL "
        'aperturaFondo
        sql = "UPDATE  " & NomeTabellaUFC & "  SET AperturaFondo =   " _
            & vbCrLf & "(Select Sum(EuroPrelievi-EuroDepositi)"
        ' AperturaFondo keeps only fund-account postings whose transaction, matched on
        ' NumeroTransazione and idsede, also has a posting on Id_contoApertura.
        sql = sql & vbCrLf & " FROM PartitaDoppia"
        sql = sql & vbCrLf & " where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(Fine)
        sql = sql & vbCrLf & " and (IdProgettoRendiconto = " & NomeTabellaUFC & ".idprogettorendiconto)"
        sql = sql & vbCrLf & " and (IdValuta = " & NomeTabellaUFC & ".idValuta)"
        sql = sql & vbCrLf & " AND IdSedeCompetenza = " & NomeTabellaUFC & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & "        IdConto =" & Id_contoFdoRischiCambioP()
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and  ( EXISTS"
        sql = sql & vbCrLf & "       (SELECT  NumeroTransazione FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "           WHERE"
        ' B is the alias. The unaliased PartitaDoppia here is the subquery's outer table, so the
        ' test is made per fund posting.
        sql = sql & vbCrLf & "          (B.NumeroTransazione = PartitaDoppia.NumeroTransazione"
        sql = sql & vbCrLf & "               and B.idsede = PartitaDoppia.idsede)"
        sql = sql & vbCrLf & "               and (  b.idconto = " & Id_contoApertura() & ")"
        sql = sql & vbCrLf & "      ))  "


        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        'Variazione 
        sql = "UPDATE  " & NomeTabellaUFC & "  SET VariazioneFondo =   " _
                       & vbCrLf & "(Select Sum(EuroPrelievi-EuroDepositi)"
        ' This is the NOT EXISTS complement of AperturaFondo, so after zero-filling, AperturaFondo
        ' + VariazioneFondo = FondoDiffCambio. For example, 100 in opening transactions and 40
        ' elsewhere give 100, 40 and 140.
        sql = sql & vbCrLf & " FROM PartitaDoppia"
        sql = sql & vbCrLf & " where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(Fine)
        sql = sql & vbCrLf & " and (IdProgettoRendiconto = " & NomeTabellaUFC & ".idprogettorendiconto)"
        sql = sql & vbCrLf & " and (IdValuta = " & NomeTabellaUFC & ".idValuta)"
        sql = sql & vbCrLf & " AND IdSedeCompetenza = " & NomeTabellaUFC & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & "       IdConto =" & Id_contoFdoRischiCambioP()
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and NOT ( EXISTS"
        sql = sql & vbCrLf & "       (SELECT  NumeroTransazione FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "          (B.NumeroTransazione = PartitaDoppia.NumeroTransazione"
        sql = sql & vbCrLf & "               and B.idsede = PartitaDoppia.idsede)"
        sql = sql & vbCrLf & "               and (  b.idconto = " & Id_contoApertura() & ")"
        sql = sql & vbCrLf & "      ))  "

        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaUFC & "  SET Debiti =   0 where Debiti IS NULL "
        ' A sum over no postings is NULL, and NULL = 0 is never true. Without this zero-fill the
        ' deletes below would keep such rows, and the arithmetic would give NULL.
        EseguiSqlComm(sql)

        'Debiti Euro
        sql = "UPDATE  " & NomeTabellaUFC & "  SET DebitiE =   0 where DebitiE IS NULL "
        EseguiSqlComm(sql)
        'Crediti
        sql = "UPDATE  " & NomeTabellaUFC & "  SET Crediti =   0 where Crediti IS NULL "
        EseguiSqlComm(sql)

        'Crediti Euro
        sql = "UPDATE  " & NomeTabellaUFC & "  SET CreditiE =   0 where CreditiE IS NULL "
        EseguiSqlComm(sql)

        'aperturaFondo
        sql = "UPDATE  " & NomeTabellaUFC & "  SET AperturaFondo =   0 where AperturaFondo IS NULL "
        EseguiSqlComm(sql)

        'Variazione 
        sql = "UPDATE  " & NomeTabellaUFC & "  SET VariazioneFondo =   0 where VariazioneFondo IS NULL "
        EseguiSqlComm(sql)

        'FondoDiffCambio
        sql = "UPDATE  " & NomeTabellaUFC & "  SET FondoDiffCambio =   0 where FondoDiffCambio IS NULL "
        EseguiSqlComm(sql)

        'Oneri Dir Cambio
        sql = "UPDATE  " & NomeTabellaUFC & "  SET OneriDiffCambio =  0 where OneriDiffCambio IS NULL "
        EseguiSqlComm(sql)

        'ProventiDiffCambio
        sql = "UPDATE  " & NomeTabellaUFC & "  SET ProventiDiffCambio =   0 where ProventiDiffCambio IS NULL "
        EseguiSqlComm(sql)
        'Differenze Cambio 
        sql = "UPDATE  " & NomeTabellaUFC & "  SET DiffCambioEsercizio =  OneriDiffCambio - ProventiDiffCambio"
        ' This runs after both operands are zero-filled. For example, OneriDiffCambio 120 and
        ' ProventiDiffCambio 50 give 70. With a NULL operand the result would be NULL.
        EseguiSqlComm(sql)
        'DiffCambiNonRea
        sql = "UPDATE  " & NomeTabellaUFC & "  SET DiffCambiNonReal =  0 where DiffCambiNonReal IS NULL"
        ' DiffCambiNonReal must be zero before the second delete and the SaldoGiroconto step
        ' compare it.
        EseguiSqlComm(sql)



        ' Rows with no debt and no credit are dropped, whatever their exchange columns hold. An
        ' example is a row seeded only by a fund-account posting.
        sql = "DELETE FROM  " & NomeTabellaUFC & "  WHERE  Debiti =   0  AND  Crediti =   0 "
        EseguiSqlComm(sql)

        sql = sql & vbCrLf & " ,  [TassoC] [Decimal] (18,6)  NULL "
        sql = sql & vbCrLf & " ,  [TassoRif] [Decimal] (18,2)  NULL "
        ' The rate is the ratio of original-currency to euro amounts, rounded to 4 places. For
        ' example, 1100 over 1000 gives 1.1. Rows whose euro total is 0 are skipped, which avoids
        ' division by zero, and their TassoC stays NULL.
        sql = "UPDATE  " & NomeTabellaUFC & "  SET TassoC =  Round((Debiti+Crediti)/ (DebitiE+CreditiE),4)"
        sql = sql & vbCrLf & " where  NOT  (DebitiE+CreditiE)=0"
        cn.Execute(sql)


        ' After this step, each remaining row has a debt or credit amount and at least one nonzero
        ' exchange column among the four tested here.
        sql = "delete from " & NomeTabellaUFC & " where"
        sql = sql & vbCrLf & " OneriDiffCambio = 0 "
        sql = sql & vbCrLf & " and ProventiDiffCambio = 0"
        sql = sql & vbCrLf & " and FondoDiffCambio = 0 and DiffCambiNonReal =0"
        EseguiSqlComm(sql)

        On Error GoTo Errore
        sql = sql & vbCrLf & " ,  [OneriDiffCambio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [ProventiDiffCambio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [DiffCambioEsercizio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [AperturaFondo] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [VariazioneFondo] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [FondoDiffCambio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [DiffCambiNonReal] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [ProvGiroconto] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoGiroconto] [Decimal] (18,2)  NULL "


        ' SaldoGiroconto becomes the magnitude of a negative DiffCambiNonReal, so -35 gives 35.
        ' Other rows keep the 0 written by the INSERT.
        sql = "UPDATE  " & NomeTabellaUFC & "  SET"
        sql = sql & vbCrLf & " SaldoGiroconto = DiffCambiNonReal*-1 where DiffCambiNonReal < 0"

        cn.Execute(sql)

        ' saldo1 collects the OneriDiffCambio total minus the ProventiDiffCambio total for DifC1.
        ' It stays 0 for any sum that comes back NULL.
        Dim saldo1 As Double = 0


        ' These labels start at zero so an empty table shows 0 instead of the previous run.
        ' VDiffiCambiNr is among them, so a NULL sum also leaves it at zero.
        Text41.Text = FormatNumber(0, 2)
        VDiffiCambiNr.Text = FormatNumber(0, 2)
        VFdoRischiCambioP1.Text = FormatNumber(0, 2)
        SCambioP1.Text = FormatNumber(0, 2)
        SCambioA1.Text = FormatNumber(0, 2)
        DifC1.Text = FormatNumber(0, 2)

        sql = sql & vbCrLf & " ,  0"
        sql = "select sum(DiffCambiNonReal) as Saldo from " & NomeTabellaUFC
        ' The single recordset rrcd1 serves every query and must be closed before it is reopened.
        ' Each aggregate returns exactly one row.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            If IsDBNull(rrcd1.Fields("Saldo").Value) = False Then
                VDiffiCambiNr.Text = FormatNumber(rrcd1.Fields("Saldo").Value, 2)
            End If
        End If
        rrcd1.Close()

        sql = "select sum(OneriDiffCambio) as Saldo from " & NomeTabellaUFC
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF = False Then
            If IsDBNull(rrcd1.Fields("Saldo").Value) = False Then
                ' saldo1 takes the total only when it is not NULL. Otherwise the subtraction below
                ' starts from 0.
                saldo1 = CDbl(rrcd1.Fields("Saldo").Value)
                SCambioP1.Text = FormatNumber(rrcd1.Fields("Saldo").Value, 2)
            End If
        End If
        rrcd1.Close()
        sql = sql & vbCrLf & " ,  0"
        sql = sql & vbCrLf & " ,  0 "

        sql = "select sum(ProventiDiffCambio) as Saldo from " & NomeTabellaUFC
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF = False Then
            If IsDBNull(rrcd1.Fields("Saldo").Value) = False Then
                ' Subtracting the proventi total gives the sum of DiffCambioEsercizio over all
                ' rows. With 120 and 50, DifC1 shows 70.
                saldo1 = saldo1 - rrcd1.Fields("saldo").Value
                SCambioA1.Text = FormatNumber(rrcd1.Fields("Saldo").Value, 2)
            End If
        End If
        rrcd1.Close()
        ' DifC1 is written even when both totals were NULL, and then shows 0.
        DifC1.Text = FormatNumber(saldo1, 2)

        sql = "select sum(DiffCambiNonReal) as Saldo from " & NomeTabellaUFC
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF = False Then
            If IsDBNull(rrcd1.Fields("Saldo").Value) = False Then
                VDiffiCambiNr.Text = FormatNumber(rrcd1.Fields("Saldo").Value, 2)
            End If
        End If
        rrcd1.Close()
        ' The FondoDiffCambio total covers only the rows left after both deletes.
        sql = "select sum(FondoDiffCambio) as Saldo from " & NomeTabellaUFC
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            If IsDBNull(rrcd1.Fields("Saldo").Value) = False Then
                VFdoRischiCambioP1.Text = FormatNumber(rrcd1.Fields("Saldo").Value, 2)
            End If
        End If
        rrcd1.Close()
        ' Because the handler resumes after an error, this line and the label updates are still
        ' reached after a failed statement.
        Cursor = Cursors.Default

        RidimensionaCCG()
        Exit Sub
' Err.Description is shown, and Resume Next continues with the statement after the one that
' failed. A failed UPDATE therefore leaves its column as it was, usually zero-filled later, and
' the remaining steps still run.
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
