' Fills the existing rows of the table TempAnalisiProgettiValuta, whose name carries the
' ApriDbSede.NomePc suffix, with per-project totals. It runs a fixed sequence of correlated UPDATE
' statements through the shared connection cn, and each statement is built in the shared variable
' sql. Rows whose IdProgetto is not 10000001 get budget, spending, income, transfer, refund and
' loan figures summed from partitadoppia or from the ledger table named by NomeContabilità, up to
' DataFine. The row with IdProgetto 10000001 instead gets figures for its own Anno, taken from
' branch C_Sede or from its idSede. Many steps leave out whole transactions that touch the
' accounts returned by Id_contoApertura, Id_contoChiusuraE and Id_contoChiusuraP. A closing pass
' turns NULL totals into 0, and any SQL error is shown, logged and skipped so the sequence goes
' on.
Partial Module StampeBilanci1_14


    ''' <summary>
    ''' Only updates rows and never inserts, so the table must already hold the project rows, plus
    ''' the 10000001 row with its Anno and idSede, before the call. DataFine bounds most per-project
    ''' sums. C_Sede only filters the cost and income columns of the 10000001 row.
    ''' </summary>
    Public Sub AggiornaTabelleAnalisiProgettiValuta(ByVal DataInizio As Date, ByVal DataFine As Date, ByVal C_Sede As Double)
        ' The handler ends with Resume Next, so a statement that fails is reported and skipped,
        ' and the following ones still run. A column whose UPDATE failed keeps its earlier value,
        ' or becomes 0 in the closing NULL pass if it was NULL.
        On Error GoTo Errore


        ' Correlated subquery: for each row it sums FirstBudget+Revisions over every CONTI row of
        ' that project. For example, rows 1000+200 and 500+0 give 1700. A project with no CONTI
        ' rows gets NULL here, which becomes 0 at the end. There is no outer WHERE, so the
        ' 10000001 row is evaluated too.
        sql = " UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET "
        sql = sql & vbCrLf & " Budget = (Select sum(FirstBudget+Revisions) as Budget from CONTI where idprogetto "
        sql = sql & vbCrLf & "  = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto)"
        cn.Execute(sql)

        ' Scalar lookup of progettitermine by id, so it relies on at most one row per id. A
        ' project with no row keeps NULL until the zeroing pass.
        sql = " UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET "
        sql = sql & vbCrLf & " TassoBudget = (Select  TassoBudget  from progettitermine where  id  "
        sql = sql & vbCrLf & "  = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto)"
        cn.Execute(sql)


        ' Net debit minus credit per project. It is limited by the project's own start and
        ' extension dates from progetti, not by DataFine, and BETWEEN includes both end dates.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " SpesoEl= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(DareRendiconto-AvereRendiconto) as eleggibile "
        sql = sql & vbCrLf & " from Partitadoppia P inner join progetti on P.idprogetto=progetti.id"
        sql = sql & vbCrLf & " where  datatransazione between Progetti.iddatestart and progetti.IdDateProroga"
        sql = sql & vbCrLf & " and (P.idprogetto= TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto)"
        ' Lines whose reporting project is 10000001 are kept out of this sum, as they are in the
        ' Speso totals below.
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        ' Drops every line whose transaction, matched on both numerotransazione and idsede, has
        ' any line on the opening account or on either closing account. A single such line removes
        ' all the lines of that transaction, not just itself.
        sql = sql & vbCrLf & "  and (NOT EXISTS"
        sql = sql & vbCrLf & "      (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "       and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "       and ("
        ' The three account functions are called while the text is built, and their results go
        ' into the SQL as literals. The statement therefore uses the ids they return at that
        ' moment.
        sql = sql & vbCrLf & "       b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      ))) "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " where   "
        ' The outer filter leaves the 10000001 row without a SpesoEl here, and the zeroing pass
        ' sets it to 0 if it is NULL.
        sql = sql & vbCrLf & " NOT idprogetto =  10000001"
        cn.Execute(sql)

        ' Uses the same exclusions as SpesoEl, but the window is everything before the DataFine
        ' cutoff, with no lower bound and no join to progetti. For example, lines with Dare 100
        ' and Avere 30 before the cutoff give 70.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " Speso= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Select Sum(DareRendiconto-AvereRendiconto) as PagatoLoco from Partitadoppia P"
        sql = sql & vbCrLf & " where   "
        sql = sql & vbCrLf & " idprogetto =  TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto"
        ' The comparison is strict, so whether transactions dated exactly on DataFine count
        ' depends on the literal that MinoreStringaData returns.
        sql = sql & vbCrLf & " AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "  and (NOT EXISTS"
        sql = sql & vbCrLf & "      (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "       and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "       and ("
        sql = sql & vbCrLf & "       b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      ))) "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " WHERE NOT IdProgetto = 10000001"
        cn.Execute(sql)

        ' Identical to Speso plus Loco = 1, while SpesoItalia below uses NOT (Loco = 1). Together
        ' the two split Speso, for example 70 = 50 local + 20 other. Lines whose Loco is NULL fall
        ' in neither, because NOT (NULL = 1) is not true.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " SpesoLoco= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Select Sum(DareRendiconto-AvereRendiconto) as PagatoLoco from Partitadoppia P"
        sql = sql & vbCrLf & " where   "
        sql = sql & vbCrLf & " idprogetto =  TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "  and (NOT EXISTS"
        sql = sql & vbCrLf & "      (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "       and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "       and ("
        sql = sql & vbCrLf & "       b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      ))) "
        sql = sql & vbCrLf & " AND (Loco = 1)"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " WHERE NOT IdProgetto = 10000001"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " SpesoItalia= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Select Sum(DareRendiconto-AvereRendiconto) as PagatoLoco from Partitadoppia P"
        sql = sql & vbCrLf & " where   "
        sql = sql & vbCrLf & " idprogetto =  TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "  and (NOT EXISTS"
        sql = sql & vbCrLf & "      (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "       and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "       and ("
        sql = sql & vbCrLf & "       b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      ))) "
        ' The complement of the Loco filter in SpesoLoco. As noted there, lines with a NULL Loco
        ' are excluded here too.
        sql = sql & vbCrLf & " AND NOT (Loco = 1)"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " WHERE NOT IdProgetto = 10000001"
        cn.Execute(sql)

        ' Income per reporting project: ledger lines on accounts whose IdGruppi starts with C.IV.,
        ' in transactions that also hold a line on F_AvereIntroitiDonor. There is no outer WHERE.
        ' For the 10000001 row the two inner project filters contradict each other, so that row
        ' gets NULL here and 0 at the end.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " Introiti= "
        sql = sql & vbCrLf & " ("

        ' Lowercasing Nome_Azienda lets any casing match the lowercase pattern. When it matches,
        ' only DareRendiconto is summed, so a line with Dare 200 and Avere 50 counts 200.
        ' Otherwise it counts 150.
        If (LCase(Nome_Azienda) Like "*evdarex*") Then
            'per il evdarex, sono stati inseriti nel bilancio solo le contabilità relative al prelievo, a parte i progetti verso ong che vengono presi dalla
            'contabilità verso Ong. si prendo tutte le partite del gruppo C.IV. meno devco a parte quelle che vengno prese dalla contabilità verso ong
            sql = sql & vbCrLf & " select sum(DareRendiconto) as pagatoloco"
        Else
            sql = sql & vbCrLf & " select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
        End If
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P  inner join conti on conti.idconto=P.idconto "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idprogettorendiconto  = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        ' N'C.IV.%' matches any IdGruppi that begins with C.IV., such as C.IV.1 or C.IV.1.2.
        sql = sql & vbCrLf & "  and  (conti.IdGruppi like N'C.IV.%')"
        ' The EXISTS checks the whole transaction: one line on F_AvereIntroitiDonor with the same
        ' numerotransazione and IdSede qualifies all the C.IV. lines beside it. The unqualified
        ' idconto inside resolves to D, the nearest table that has that column.
        sql = sql & vbCrLf & "  and  exists "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D   "
        sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and idconto= " & F_AvereIntroitiDonor()
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' The same query as Introiti, limited to Loco = 1. Its result is added into Ricevuto
        ' further down, so this step must run before that addition.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " IntroitiLoco= "
        sql = sql & vbCrLf & " ("
        If (LCase(Nome_Azienda) Like "*evdarex*") Then
            'per il evdarex, sono stati inseriti nel bilancio solo le contabilità relative al prelievo, a parte i progetti verso ong che vengono presi dalla
            'contabilità verso Ong. si prendo tutte le partite del gruppo C.IV. meno devco a parte quelle che vengno prese dalla contabilità verso ong
            sql = sql & vbCrLf & " select sum(DareRendiconto) as pagatoloco"
        Else
            sql = sql & vbCrLf & " select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
        End If
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P  inner join conti on conti.idconto=P.idconto "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idprogettorendiconto  = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  and  (conti.IdGruppi like N'C.IV.%')"
        sql = sql & vbCrLf & "  and  exists "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D   "
        sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and idconto= " & F_AvereIntroitiDonor()
        sql = sql & vbCrLf & "  )"
        ' This Loco test sits after the closing parenthesis of the EXISTS. It therefore filters
        ' the summed lines P, not the lines matched inside the EXISTS.
        sql = sql & vbCrLf & " AND (Loco = 1)"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' Credit minus debit, the opposite sign to the spending totals: a line with Avere 400 and
        ' Dare 0 adds 400. It takes C.IV. lines ending in 1 from transactions that contain an
        ' F_ContoInvii line.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " Sent= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P  inner join conti on conti.idconto=P.idconto "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idprogettorendiconto  = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        ' 'C.IV.%1' requires the code to end in 1 after the C.IV. prefix. C.IV.1 and C.IV.2.1
        ' match, while C.IV.2 does not.
        sql = sql & vbCrLf & "  and  (conti.IdGruppi like N'C.IV.%1')"
        sql = sql & vbCrLf & "  and  exists "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D   "
        sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & "  )"
        ' Any transaction with a line on F_ProgettiCreditiOng or F_ProgettiDebiti_V_Ong is dropped
        ' from Sent entirely. These same two accounts drive RimbRicevuti and RimbAOng below.
        sql = sql & vbCrLf & "  and NOT exists "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D   "
        sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and ("
        sql = sql & vbCrLf & "           idconto = " & F_ProgettiCreditiOng()
        sql = sql & vbCrLf & "          OR idconto = " & F_ProgettiDebiti_V_Ong()
        sql = sql & vbCrLf & "          )"
        sql = sql & vbCrLf & "      )"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  where NOT (IdProgetto=10000001)"
        cn.Execute(sql)

        ' Sums credit minus debit read from the F_ContoTransfers line itself, not from the lines
        ' beside it, with Loco = 1 and before the cutoff. The C.IV. test moves into the EXISTS,
        ' which here asks for a sibling line in a group ending in 2.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " Ricevuto= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P "
        sql = sql & vbCrLf & "  where  (idProgettoRendiconto  = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "  AND  idconto = " & F_ContoTransfers()
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  AND (Loco = 1)"
        sql = sql & vbCrLf & "  AND  exists "
        sql = sql & vbCrLf & "      ("
        sql = sql & vbCrLf & "      select D.idconto from  " & NomeContabilità & " D  inner join conti CC on CC.idconto=D.idconto   "
        sql = sql & vbCrLf & "      where (D.numerotransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "      and (D.idsede = P.IdSede)  "
        sql = sql & vbCrLf & "      AND (CC.IdGruppi like N'C.IV.%2' )"
        sql = sql & vbCrLf & "      )"
        ' The four NOT EXISTS probes check the transaction against each of the four number columns
        ' of partitadoppiaCollegate: numerotransazione and numerotransazione1 to
        ' numerotransazione3. A transaction linked in any of these slots by one of the listed Form
        ' values is left out.
        sql = sql & vbCrLf & "  AND  NOT exists "
        sql = sql & vbCrLf & "      ("
        sql = sql & vbCrLf & "      select Numerotransazione from  partitadoppiaCollegate PC1     "
        sql = sql & vbCrLf & "      where  PC1.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and  PC1.idsede = P.IdSede  "
        ' Form Like 'TransfersHQCambia%IE' catches every form name with that prefix and suffix.
        ' Changing this list means changing all four probes here and the four matching probes in
        ' the RimbRicevuti update for the 10000001 row.
        sql = sql & vbCrLf & "      and  (Form Like 'TransfersHQCambia%IE' OR Form = 'TransferhqToHq' OR Form = 'TransfersInviaPR' OR Form = 'TransfersLoanHq' OR Form = 'TransfersProjToOng' )"
        sql = sql & vbCrLf & "      )"
        sql = sql & vbCrLf & "  AND  NOT exists "
        sql = sql & vbCrLf & "      ("
        sql = sql & vbCrLf & "      select Numerotransazione1 from  partitadoppiaCollegate PC2     "
        sql = sql & vbCrLf & "      where  PC2.numerotransazione1 = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and  PC2.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and  (Form Like 'TransfersHQCambia%IE' OR Form = 'TransferhqToHq' OR Form = 'TransfersInviaPR' OR Form = 'TransfersLoanHq' OR Form = 'TransfersProjToOng' )"
        sql = sql & vbCrLf & "      )"
        sql = sql & vbCrLf & "  AND  NOT exists "
        sql = sql & vbCrLf & "      ("
        sql = sql & vbCrLf & "      select Numerotransazione2 from  partitadoppiaCollegate PC3     "
        sql = sql & vbCrLf & "      where PC3.numerotransazione2 = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and PC3.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and  (Form Like 'TransfersHQCambia%IE' OR Form = 'TransferhqToHq' OR Form = 'TransfersInviaPR' OR Form = 'TransfersLoanHq' OR Form = 'TransfersProjToOng' )"
        sql = sql & vbCrLf & "      )"
        sql = sql & vbCrLf & "  AND  NOT exists "
        sql = sql & vbCrLf & "      ("
        sql = sql & vbCrLf & "      select Numerotransazione3 from  partitadoppiaCollegate PC4     "
        sql = sql & vbCrLf & "      where PC4.numerotransazione3 = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and PC4.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and  (Form Like 'TransfersHQCambia%IE' OR Form = 'TransferhqToHq' OR Form = 'TransfersInviaPR' OR Form = 'TransfersLoanHq' OR Form = 'TransfersProjToOng' )"
        sql = sql & vbCrLf & "      )"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "  where NOT (IdProgetto=10000001)"
        cn.Execute(sql)

        ' SUM over no lines gives NULL, and NULL plus a number is NULL, so both operands are
        ' zeroed before they are added. For example, Ricevuto NULL with IntroitiLoco 50 would
        ' otherwise yield NULL instead of 50.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET Ricevuto= 0 where Ricevuto is null"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET IntroitiLoco= 0 where IntroitiLoco is null"
        cn.Execute(sql)

        ' Adds rather than assigns, on every row, so Ricevuto must already hold the transfer total
        ' computed above. For example, 300 + 50 gives 350.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET Ricevuto= Ricevuto+IntroitiLoco  "
        cn.Execute(sql)


        ' Sums only the debit side of F_ProgettiDebiti_V_Ong lines with Loco = 1 before the
        ' cutoff. A line counts only when its transaction also has a line in a C.IV. group ending
        ' in 2 or on report code G09.99.0002. There is no 10000001 exclusion and no outer WHERE,
        ' so the 10000001 row is computed like any other row.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " RimbAOng= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where  idProgettoRendiconto  = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  and  idconto = " & F_ProgettiDebiti_V_Ong()
        sql = sql & vbCrLf & "  AND (Loco = 1)"
        sql = sql & vbCrLf & "   and  exists "
        sql = sql & vbCrLf & "   ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql = sql & vbCrLf & "   where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "   and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "  and "
        ' The inner join reuses the name conti, which inside the EXISTS refers to the inner table
        ' joined to D.
        sql = sql & vbCrLf & "  ((conti.IdGruppi like N'C.IV.%2') OR (Conti.contoreport ='G09.99.0002')))"
        sql = sql & vbCrLf & "   )     "
        cn.Execute(sql)


        ' Credit minus debit on F_ProgettiCreditiOng lines before the cutoff. The sibling test
        ' uses report code G09.99.0001, and unlike RimbAOng there is no Loco filter. The value
        ' written on the 10000001 row is replaced by the dedicated RimbRicevuti update further
        ' down, which assigns it again.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " RimbRicevuti= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idProgettoRendiconto    = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  and  idconto = " & F_ProgettiCreditiOng()
        sql = sql & vbCrLf & "   and  exists "
        sql = sql & vbCrLf & "   ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql = sql & vbCrLf & "   where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "   and D.idsede = P.IdSede"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  ((conti.IdGruppi like N'C.IV.%2') OR (Conti.contoreport ='G09.99.0001'))"
        sql = sql & vbCrLf & "   )     "
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)


        ' Net debit minus credit on the F_ContoInvii and F_IdContoTransitorio lines with Loco = 1,
        ' counted only when the same transaction has a line on F_ContoCompensazioni. The
        ' parentheses around the two accounts keep the OR from bypassing the date and Loco
        ' conditions.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " Compensazioni= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P "
        sql = sql & vbCrLf & "  where  (idProgettoRendiconto  = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "  AND  (idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & "  OR  idconto = " & F_IdContoTransitorio() & ")"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  AND (Loco = 1)"
        sql = sql & vbCrLf & "  and  ( EXISTS"
        sql = sql & vbCrLf & "      (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "       and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "       and ("
        sql = sql & vbCrLf & "       b.Idconto=" & F_ContoCompensazioni()
        sql = sql & vbCrLf & "      ))) "
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' LoanSent and LoanRec read the same F_ContoPrestitiAProgetti lines and split them by
        ' side. A line with Dare 500 adds 500 here, and one with Avere 200 adds 200 to LoanRec;
        ' neither total nets the other side.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " LoanSent= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idProgettoRendiconto  = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  AND idconto = " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & "  AND (Loco = 1)"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " LoanRec= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(AvereRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where  idProgettoRendiconto   = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  and   idconto = " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & "  AND (Loco = 1)"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' Debit total from partitadoppia lines whose Badge matches a Contatti row with
        ' IdTipoAnagrafica 20, with Loco = 1 and before the cutoff, in transactions that hold a
        ' C.IV. line ending in .2. The inner join drops lines with no matching contact, and a
        ' Badge that matches several Contatti rows would count the line once per match.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " PagRimbDonorLoco= "
        sql = sql & vbCrLf & " (SELECT SUM(P.DareRendiconto) AS Speso"
        sql = sql & vbCrLf & "      FROM  partitadoppia AS P "
        sql = sql & vbCrLf & "      INNER JOIN Contatti C ON C.Badge=P.Badge"
        sql = sql & vbCrLf & "      WHERE "
        sql = sql & vbCrLf & "      (IdTipoAnagrafica=20 ) "
        sql = sql & vbCrLf & "      AND (Loco = 1)"
        sql = sql & vbCrLf & "      AND ( idProgettoRendiconto   = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".IdProgetto) "
        sql = sql & vbCrLf & "      AND (datatransazione < " & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "      AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "   and  exists "
        sql = sql & vbCrLf & "   ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
        ' 'C.IV.%.2' needs a dot right before the final 2. C.IV.1.2 matches, but C.IV.2 does not,
        ' unlike the 'C.IV.%2' pattern used by the other updates.
        sql = sql & vbCrLf & "      and  (conti.IdGruppi like N'C.IV.%.2') )"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  where NOT (IdProgetto=10000001)"
        cn.Execute(sql)

        ' From here on the blocks fill only the 10000001 row. They use EuroDepositi and
        ' EuroPrelievi instead of the Rendiconto amounts, and select by calendar year and branch
        ' instead of by DataFine. Deposits minus withdrawals: EuroDepositi 800 and EuroPrelievi
        ' 100 give 700.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " CostiExpat= "
        sql = sql & vbCrLf & " (SELECT SUM(P.EuroDepositi - P.EuroPrelievi) AS Speso"
        sql = sql & vbCrLf & "      FROM  partitadoppia AS P "
        sql = sql & vbCrLf & "            INNER JOIN conti ON P.IDConto = conti.IdConto"
        sql = sql & vbCrLf & "            WHERE"
        sql = sql & vbCrLf & "              (conti.ContoReport = 'V99.01.0001')"
        sql = sql & vbCrLf & "              AND (IdProgettorendiconto= 10000001) "
        ' C_Sede is joined into the text with &, so its string form must read as a valid SQL
        ' number. A whole value such as 12 becomes 12.
        sql = sql & vbCrLf & "              AND (IdSedeCompetenza= " & C_Sede & ") "
        sql = sql & vbCrLf & "              AND (Loco=1) "
        ' Only transactions whose year equals the row's Anno count, whatever DataFine is.
        sql = sql & vbCrLf & "              AND (Year(datatransazione) = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".Anno)"
        sql = sql & vbCrLf & "  and (NOT EXISTS"
        sql = sql & vbCrLf & "      (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "       and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "       and ("
        sql = sql & vbCrLf & "       b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      ))) "
        ' Every grouped column is pinned by the WHERE: the year to Anno and the others to
        ' constants. The subquery therefore yields at most one row and stays usable as a scalar.
        ' With no matching lines it yields no row, and the UPDATE stores NULL.
        sql = sql & vbCrLf & "             GROUP BY Year(datatransazione) , IdProgettorendiconto, IdSedeCompetenza,Conti.ContoReport, Loco"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  where (IdProgetto=10000001)"
        cn.Execute(sql)

        ' Unlike the cost blocks beside it, this one does not exclude opening or closing
        ' transactions. It instead requires a sibling line in a C.IV. group ending in 2, read
        ' through the inner conti inside the EXISTS.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " ExpLoco= "
        sql = sql & vbCrLf & " (SELECT SUM(P.EuroDepositi - P.EuroPrelievi) AS Speso"
        sql = sql & vbCrLf & "      FROM  partitadoppia AS P "
        sql = sql & vbCrLf & "            INNER JOIN conti ON P.IDConto = conti.IdConto"
        sql = sql & vbCrLf & "            WHERE"
        sql = sql & vbCrLf & "              (conti.ContoReport = 'B05.01.0004')"
        sql = sql & vbCrLf & "              AND (IdProgettorendiconto= 10000001) "
        sql = sql & vbCrLf & "              AND (IdSedeCompetenza= " & C_Sede & ") "
        sql = sql & vbCrLf & "              AND (Loco=1) "
        sql = sql & vbCrLf & "              AND (Year(datatransazione) = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".Anno)"
        sql = sql & vbCrLf & "              and  exists "
        sql = sql & vbCrLf & "              ("
        sql = sql & vbCrLf & "              select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql = sql & vbCrLf & "              where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "              and D.idsede = P.IdSede"
        sql = sql & vbCrLf & "              and (conti.IdGruppi like N'C.IV.%2')"
        sql = sql & vbCrLf & "              )     "
        sql = sql & vbCrLf & "             GROUP BY Year(datatransazione) , IdProgettorendiconto, IdSedeCompetenza,Conti.ContoReport, Loco"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  where (IdProgetto=10000001)"
        cn.Execute(sql)

        ' The same shape as CostiExpat, for report code V99.03.0001. The grouping leaves out
        ' ContoReport, which changes nothing because the WHERE fixes it.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " CostiLocalStaff= "
        sql = sql & vbCrLf & " (SELECT SUM(P.EuroDepositi - P.EuroPrelievi) AS Speso"
        sql = sql & vbCrLf & "      FROM  partitadoppia AS P "
        sql = sql & vbCrLf & "            INNER JOIN conti ON P.IDConto = conti.IdConto"
        sql = sql & vbCrLf & "            WHERE"
        sql = sql & vbCrLf & "              (conti.ContoReport = 'V99.03.0001')"
        sql = sql & vbCrLf & "              AND (IdProgettorendiconto= 10000001) "
        sql = sql & vbCrLf & "              AND (IdSedeCompetenza= " & C_Sede & ") "
        sql = sql & vbCrLf & "              AND (Loco=1) "
        sql = sql & vbCrLf & "              AND (Year(datatransazione) = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".Anno)"
        sql = sql & vbCrLf & "  and (NOT EXISTS"
        sql = sql & vbCrLf & "      (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "       and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "       and ("
        sql = sql & vbCrLf & "       b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      ))) "
        sql = sql & vbCrLf & "             GROUP BY Year(datatransazione) , IdProgettorendiconto, IdSedeCompetenza, Loco"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  where (IdProgetto=10000001)"
        cn.Execute(sql)

        ' The BETWEEN tests compare strings, which act as a numeric range only because these codes
        ' share one fixed-width format. Together they take V99.04.0001 to 0017 and 0019 to 0026
        ' and leave out V99.04.0018, which the RimbRicevuti update for this row includes.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " CostiAltriLoco= "
        sql = sql & vbCrLf & " (SELECT SUM(P.EuroDepositi - P.EuroPrelievi) AS Speso"
        sql = sql & vbCrLf & "      FROM  partitadoppia AS P "
        sql = sql & vbCrLf & "            INNER JOIN conti ON P.IDConto = conti.IdConto"
        sql = sql & vbCrLf & "            WHERE"
        sql = sql & vbCrLf & "              ((conti.ContoReport Between 'V99.04.0001' and 'V99.04.0017')"
        sql = sql & vbCrLf & "              OR (conti.ContoReport Between 'V99.04.0019' and 'V99.04.0026'))"
        sql = sql & vbCrLf & "              AND (IdProgettorendiconto= 10000001) "
        sql = sql & vbCrLf & "              AND (IdSedeCompetenza= " & C_Sede & ") "
        sql = sql & vbCrLf & "              AND (Loco=1) "
        sql = sql & vbCrLf & "              AND (Year(datatransazione) = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".Anno)"
        sql = sql & vbCrLf & "  and (NOT EXISTS"
        sql = sql & vbCrLf & "      (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "       and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "       and ("
        sql = sql & vbCrLf & "       b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      ))) "
        sql = sql & vbCrLf & "             GROUP BY Year(datatransazione) , IdProgettorendiconto, IdSedeCompetenza, Loco"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  where (IdProgetto=10000001)"
        cn.Execute(sql)

        ' The sign is reversed to withdrawals minus deposits, so EuroPrelievi 600 and EuroDepositi
        ' 100 give 500. Besides one of the four listed report codes, the account must have
        ' IdMastro = 1.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " IntroitiOngLoco= "
        sql = sql & vbCrLf & " (SELECT SUM(P.EuroPrelievi - P.EuroDepositi) AS Speso"
        sql = sql & vbCrLf & "      FROM  partitadoppia AS P "
        sql = sql & vbCrLf & "            INNER JOIN conti ON P.IDConto = conti.IdConto"
        sql = sql & vbCrLf & "            WHERE"
        sql = sql & vbCrLf & "              (conti.IdMastro = 1)"
        sql = sql & vbCrLf & "              AND (conti.ContoReport = 'Z99.01.0004' "
        sql = sql & vbCrLf & "                      OR Conti.contoreport = 'Z99.01.0002' "
        sql = sql & vbCrLf & "                      OR Conti.contoreport = 'Z99.01.0005' "
        sql = sql & vbCrLf & "                      OR Conti.contoreport ='Z99.01.0007')"
        sql = sql & vbCrLf & "              AND (IdProgettorendiconto= 10000001) "
        sql = sql & vbCrLf & "              AND (IdSedeCompetenza= " & C_Sede & ") "
        sql = sql & vbCrLf & "              AND (Loco=1) "
        sql = sql & vbCrLf & "              AND (Year(datatransazione) = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".Anno)"
        sql = sql & vbCrLf & "              and (NOT EXISTS"
        sql = sql & vbCrLf & "                      (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "                      WHERE"
        sql = sql & vbCrLf & "                          (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "                              and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "                          and ("
        sql = sql & vbCrLf & "                              b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & "                              or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & "                              or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & "                      ))) "
        sql = sql & vbCrLf & "  GROUP BY Year(datatransazione) , IdProgettorendiconto, IdSedeCompetenza, Loco"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  where (IdProgetto=10000001)"
        cn.Execute(sql)


        ' Assigns, and so replaces what the earlier RimbRicevuti update wrote on this row. The
        ' branch comes from the row's own idSede column, not from C_Sede. The amount is credit
        ' minus debit on C.IV. lines or on report codes V99.04.0018 and Z99.01.0003, in
        ' transactions that have an F_ContoTransfers line and are neither linked by the listed
        ' forms nor touched by the opening and closing accounts.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET"
        sql = sql & vbCrLf & " RimbRicevuti= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P inner join conti on conti.idconto=P.idconto"
        sql = sql & vbCrLf & "  where  (idProgettoRendiconto  = 10000001)"
        ' The OR group is wrapped in parentheses so that it cannot bypass the branch, Loco and
        ' year conditions that follow.
        sql = sql & vbCrLf & "  AND  (conti.IdGruppi like N'C.IV.%' OR Conti.contoreport ='V99.04.0018' OR Conti.contoreport ='Z99.01.0003')"
        sql = sql & vbCrLf & "              AND (IdSedeCompetenza= TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".idSede) "
        sql = sql & vbCrLf & "              AND (Loco=1) "
        sql = sql & vbCrLf & "              AND (Year(datatransazione) = TempAnalisiProgettiValuta" & ApriDbSede.NomePc & ".Anno)"
        sql = sql & vbCrLf & "  AND  exists "
        sql = sql & vbCrLf & "      ("
        sql = sql & vbCrLf & "      select D.idconto from  " & NomeContabilità & " D     "
        sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
        ' Here the F_ContoTransfers account only qualifies the transaction; the summed lines are
        ' the C.IV. and report-code lines chosen above.
        sql = sql & vbCrLf & "      and  idconto = " & F_ContoTransfers()

        sql = sql & vbCrLf & "      )"
        sql = sql & vbCrLf & "  AND  NOT exists "
        sql = sql & vbCrLf & "      ("
        sql = sql & vbCrLf & "      select Numerotransazione from  partitadoppiaCollegate PC1     "
        sql = sql & vbCrLf & "      where  PC1.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and  PC1.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and  (Form Like 'TransfersHQCambia%IE' OR Form = 'TransferhqToHq' OR Form = 'TransfersInviaPR' OR Form = 'TransfersLoanHq' OR Form = 'TransfersProjToOng' )"
        sql = sql & vbCrLf & "      )"
        sql = sql & vbCrLf & "  AND  NOT exists "
        sql = sql & vbCrLf & "      ("
        sql = sql & vbCrLf & "      select Numerotransazione1 from  partitadoppiaCollegate PC2     "
        sql = sql & vbCrLf & "      where  PC2.numerotransazione1 = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and  PC2.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and  (Form Like 'TransfersHQCambia%IE' OR Form = 'TransferhqToHq' OR Form = 'TransfersInviaPR' OR Form = 'TransfersLoanHq' OR Form = 'TransfersProjToOng' )"
        sql = sql & vbCrLf & "      )"
        sql = sql & vbCrLf & "  AND  NOT exists "
        sql = sql & vbCrLf & "      ("
        sql = sql & vbCrLf & "      select Numerotransazione2 from  partitadoppiaCollegate PC3     "
        sql = sql & vbCrLf & "      where PC3.numerotransazione2 = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and PC3.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and  (Form Like 'TransfersHQCambia%IE' OR Form = 'TransferhqToHq' OR Form = 'TransfersInviaPR' OR Form = 'TransfersLoanHq' OR Form = 'TransfersProjToOng' )"
        sql = sql & vbCrLf & "      )"
        sql = sql & vbCrLf & "  AND  NOT exists "
        sql = sql & vbCrLf & "      ("
        sql = sql & vbCrLf & "      select Numerotransazione3 from  partitadoppiaCollegate PC4     "
        sql = sql & vbCrLf & "      where PC4.numerotransazione3 = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and PC4.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and  (Form Like 'TransfersHQCambia%IE' OR Form = 'TransferhqToHq' OR Form = 'TransfersInviaPR' OR Form = 'TransfersLoanHq' OR Form = 'TransfersProjToOng' )"
        sql = sql & vbCrLf & "      )"
        sql = sql & vbCrLf & "  and (NOT EXISTS"
        sql = sql & vbCrLf & "      (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "       WHERE"
        sql = sql & vbCrLf & "      (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "       and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "       and ("
        sql = sql & vbCrLf & "       b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & "       or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      ))) "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "  where (IdProgetto=10000001)"
        cn.Execute(sql)

        ' Zeroes again right before the addition below, so that sum cannot turn into NULL.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET Ricevuto= 0 where Ricevuto is null"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET IntroitiLoco= 0 where IntroitiLoco is null"
        cn.Execute(sql)

        ' The WHERE limits this addition to the 10000001 row. Every other row already received
        ' IntroitiLoco in the earlier addition, which had no WHERE, and must not receive it twice.
        sql = "UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET Ricevuto= Ricevuto+IntroitiLoco  WHERE (IdProgetto=10000001)"
        cn.Execute(sql)

        ' Closing pass: each listed column that is still NULL becomes 0. A column is NULL here
        ' when its subquery matched nothing, when its update failed and was skipped, or when this
        ' method does not compute it.
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET TassoBudget=0 Where TassoBudget IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET Budget=0 Where Budget IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET BudgetEuro=0 Where BudgetEuro IS NULL")

        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET Speso=0 Where Speso IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET SpesoEl=0 Where SpesoEl IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET SpesoItalia=0 Where SpesoItalia IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET SpesoItalia=0 Where SpesoItalia IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET SpesoLoco=0 Where SpesoLoco IS NULL")

        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET Introiti=0 Where Introiti IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET IntroitiLoco=0 Where IntroitiLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET Sent=0 Where Sent IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET Ricevuto=0 Where Ricevuto IS NULL")

        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET RimbAOng=0 Where RimbAOng IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET RimbRicevuti=0 Where RimbRicevuti IS NULL")

        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET LoanRec=0 Where LoanRec IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET LoanSent=0 Where LoanSent IS NULL")


        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET Compensazioni=0 Where Compensazioni IS NULL")

        ' RecuperoStruttura, AdvancedByNgo, RipartitoLoco, AltriDebitiLoco, PagFornitoriLoco,
        ' PagDebitiLoco and AcquistiFornitoriLoco are only defaulted by this method, never
        ' computed in it.
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET RecuperoStruttura=0 Where RecuperoStruttura IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET AdvancedByNgo=0 Where AdvancedByNgo IS NULL")

        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET RipartitoLoco=0 Where RipartitoLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET AltriDebitiLoco=0 Where AltriDebitiLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET CostiExpat=0 Where CostiExpat IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET ExpLoco=0 Where ExpLoco IS NULL")

        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET CostiLocalStaff=0 Where CostiLocalStaff IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET CostiAltriLoco=0 Where CostiAltriLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET IntroitiOngLoco=0 Where IntroitiOngLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET PagFornitoriLoco=0 Where PagFornitoriLoco IS NULL")


        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET PagDebitiLoco=0 Where PagDebitiLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET PagRimbDonorLoco=0 Where PagRimbDonorLoco IS NULL")

        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET AcquistiFornitoriLoco=0 Where AcquistiFornitoriLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET PagRimbDonorLoco=0 Where PagRimbDonorLoco IS NULL")

        ' Clamps a negative PagFornitoriLoco to 0. It runs after that column's NULL default, so
        ' both cases end as 0: -35 becomes 0, while 120 stays 120.
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & ApriDbSede.NomePc & " SET PagFornitoriLoco=0 where PagFornitoriLoco <0")

        ' Exit Sub keeps the normal path from falling into the error handler.
        Exit Sub
' Reached from any failing statement, because the handler was armed at the start of the method.
Errore:
        ' Shows the error text, then passes sql to SalvaInTxtComando. For the one-line updates
        ' near the end, sql is not reassigned, so it still holds the last statement built in that
        ' variable.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' Resume Next continues at the statement after the one that failed, so the remaining
        ' updates and the zeroing pass still run with the handler still armed.
        Resume Next

    End Sub
End Module
