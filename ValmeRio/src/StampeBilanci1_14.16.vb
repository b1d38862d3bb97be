' Fills the numeric columns of a per-machine temporary analysis table, named
' TempAnalisiProgettiValuta followed by NomePc, with totals drawn from the double-entry ledger:
' budget, spending, income, transfers, reimbursements, loans and offsets. The single procedure
' builds each UPDATE as text in the shared sql variable and runs it on the shared connection cn,
' one column per statement. Each statement uses correlated subqueries keyed on the row's
' IdProgetto. Rows with IdProgetto 10000001 are mostly skipped by the per-project statements and
' instead get cost and income totals matched by year and site. Because SUM over no rows yields
' NULL, columns are set to 0 before they are added together and again in a closing block. A
' failing statement is reported and logged, and execution goes on with the next one.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports System.Management

Partial Module StampeBilanci1_14

    ''' <summary>
    ''' Only updates existing rows and never inserts, so the temporary table must already hold the
    ''' rows, with the IdProgetto, Anno and idSede values the queries match on. DataFine is the
    ''' exclusive upper bound of most ledger queries. C_Sede picks the site for the year-based cost
    ''' and income totals of the 10000001 rows. Nothing is returned; the results live only in the
    ''' table.
    ''' </summary>
    Public Sub AggiornaTabelleAnalisiProgettiValutaNew(ByVal DataInizio As Date,
                                 ByVal DataFine As Date, ByVal C_Sede As Double)

        ' Any runtime error jumps to L0, where the message is shown, the current text of sql is
        ' saved and Resume Next continues after the failing statement. A failed UPDATE therefore
        ' leaves its column unchanged while every later statement still runs, and the NULL resets
        ' near the end may then turn that column to 0.
        On Error GoTo L0


        ' Budget takes, for each row, the sum of FirstBudget+Revisions over the CONTI rows
        ' carrying that project id; for example, rows (1000, 200) and (500, 0) give 1700. A CONTI
        ' row where either operand is NULL adds nothing, because SUM skips NULL. There is no outer
        ' WHERE, so every row is updated, and a project with no CONTI rows gets NULL, which is set
        ' to 0 at the end.
        sql = "" _
& " UPDATE TempAnalisiProgettiValuta" & NomePc & " SET "
        sql = sql & vbCrLf & " Budget = (Select sum(FirstBudget+Revisions) as Budget from " _
& "CONTI where idprogetto "
        sql = sql & vbCrLf & "  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"

        cn.Execute(sql)

        ' TassoBudget is copied from the progettitermine row whose id equals the project. The
        ' scalar subquery must return at most one row: with more, the statement fails and the
        ' error handler takes over; with none, the column becomes NULL until the final reset makes
        ' it 0.
        sql = "" _
& " UPDATE TempAnalisiProgettiValuta" & NomePc & " SET "
        sql = sql & vbCrLf & " TassoBudget = (Select  TassoBudget  from progettitermine" _
                        & " where  id  "
        sql = sql & vbCrLf & "  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"

        cn.Execute(sql)
        ' spesoEl

        sql = "" _
& "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' SpesoEl is the net Dare minus Avere of the project's ledger rows in partitadoppia. It is
        ' limited to the project's own window from iddatestart to IdDateProroga, both ends
        ' included by BETWEEN, rather than to DataFine. For example, Dare 800 and Avere 50 inside
        ' the window give 750, while a posting dated one day after IdDateProroga is ignored. The
        ' inner join drops projects that have no progetti row.
        sql = sql & vbCrLf & " SpesoEl= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(DareRendiconto-AvereRendiconto) as eleggibile "
        sql = sql & vbCrLf & " from Partitadoppia P inner join progetti on P.idprogetto=progetti.id"
        sql = sql & vbCrLf & " where  datatransazione between Progetti.iddatestart and progetti.IdDateProroga"

        sql = sql & vbCrLf & " and (P.idprogetto= TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
        ' Legs assigned to the reporting project 10000001 are left out even when their idprogetto
        ' matches, so they never count as project spending.
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        ' A whole transaction is discarded when any of its legs, matched on the pair
        ' numerotransazione and idsede, posts to one of the three accounts returned by
        ' Id_contoApertura, Id_contoChiusuraE or Id_contoChiusuraP. The same opening and closing
        ' filter recurs in Speso, SpesoLoco, SpesoItalia and several 10000001 totals, so a change
        ' to it usually belongs in all of them.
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
        ' The 10000001 row is not touched here. It keeps whatever SpesoEl it already held until
        ' the final reset turns a NULL into 0.
        sql = sql & vbCrLf & " where   "
        sql = sql & vbCrLf & " NOT idprogetto =  10000001"


        cn.Execute(sql)

        sql = "" _
        & "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' Speso uses the same net Dare minus Avere and the same exclusions as SpesoEl, but no
        ' project window. Every leg strictly before the date literal that MinoreStringaData builds
        ' from DataFine counts, however early. It reads partitadoppia without joining progetti, so
        ' a project missing from progetti still gets a value here.
        sql = sql & vbCrLf & " Speso= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Select Sum(DareRendiconto-AvereRendiconto) as PagatoLoco from Partitadoppia P"
        sql = sql & vbCrLf & " where   "
        sql = sql & vbCrLf & " idprogetto =  TempAnalisiProgettiValuta" & NomePc & ".IdProgetto"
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


        sql = "" _
        & "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' SpesoLoco repeats Speso and keeps only legs with Loco = 1; SpesoItalia below keeps the
        ' rest. With Loco values of only 1 and 0, a Speso of 900 made of 600 with Loco 1 and 300
        ' with Loco 0 yields SpesoLoco 600 and SpesoItalia 300.
        sql = sql & vbCrLf & " SpesoLoco= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Select Sum(DareRendiconto-AvereRendiconto) as PagatoLoco from Partitadoppia P"
        sql = sql & vbCrLf & " where   "
        sql = sql & vbCrLf & " idprogetto =  TempAnalisiProgettiValuta" & NomePc & ".IdProgetto"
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
        ' The Loco test sits outside the NOT EXISTS parentheses, so it filters the P rows of the
        ' outer subquery, not the opening and closing legs looked up inside.
        sql = sql & vbCrLf & " AND (Loco = 1)"

        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " WHERE NOT IdProgetto = 10000001"

        cn.Execute(sql)

        sql = "" _
        & "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' SpesoItalia is the complement, using NOT (Loco = 1). Under SQL three-valued logic a leg
        ' whose Loco is NULL passes neither test, so it appears in Speso but in neither SpesoLoco
        ' nor SpesoItalia.
        sql = sql & vbCrLf & " SpesoItalia= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Select Sum(DareRendiconto-AvereRendiconto) as PagatoLoco from Partitadoppia P"
        sql = sql & vbCrLf & " where   "
        sql = sql & vbCrLf & " idprogetto =  TempAnalisiProgettiValuta" & NomePc & ".IdProgetto"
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
        sql = sql & vbCrLf & " AND NOT (Loco = 1)"

        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " WHERE NOT IdProgetto = 10000001"

        cn.Execute(sql)

        'Introiti


        sql = "" _
        & "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' Introiti sums the project's legs on accounts whose IdGruppi starts with C.IV., provided
        ' the same transaction (same number and idsede) has a leg on the account
        ' F_AvereIntroitiDonor returns. There is no outer WHERE. For the 10000001 row, however,
        ' the inner filter asks idprogettorendiconto to be 10000001 and not 10000001 at once, so
        ' that row always gets NULL and later 0.
        sql = sql & vbCrLf & " Introiti= "
        sql = sql & vbCrLf & " ("

        ' The sign rule depends on the company name: LCase plus Like with * wildcards makes a
        ' case-insensitive substring test. When the name matches, only Dare is summed; otherwise
        ' Dare minus Avere is summed. A leg with Dare 1000 and Avere 200 therefore gives 1000 in
        ' the first case and 800 in the second. IntroitiLoco repeats the same switch.
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            sql = sql & vbCrLf & " select sum(DareRendiconto) as pagatoloco"
        Else
            sql = sql & vbCrLf & " select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
        End If

        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P  inner join conti on conti.idconto=P.idconto "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idprogettorendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"

        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  and  (conti.IdGruppi like N'C.IV.%')"

        ' The EXISTS reads the ledger again as D to find another leg of the same transaction.
        ' Unlike the outer project legs, that leg gets no project, date or Loco filter.
        sql = sql & vbCrLf & "  and  exists "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D   "
        sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and idconto= " & F_AvereIntroitiDonor()
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        sql = "" _
       & "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' IntroitiLoco is Introiti restricted to Loco = 1 legs. It is later added into Ricevuto,
        ' so it is set to 0 before that addition.
        sql = sql & vbCrLf & " IntroitiLoco= "
        sql = sql & vbCrLf & " ("

        If LCase(Nome_Azienda) Like "*evdarex*" Then
            sql = sql & vbCrLf & " select sum(DareRendiconto) as pagatoloco"
        Else
            sql = sql & vbCrLf & " select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
        End If

        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P  inner join conti on conti.idconto=P.idconto "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idprogettorendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"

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

        ' As in SpesoLoco, this Loco test follows the closing parenthesis of the EXISTS, so it
        ' filters the outer P rows.
        sql = sql & vbCrLf & " AND (Loco = 1)"

        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        ''Sent

        sql = "" _
        & "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' Sent is the net Avere minus Dare, the reverse sign of Introiti. It covers project legs
        ' whose IdGruppi starts with C.IV. and ends with 1, in transactions that also post to the
        ' account F_ContoInvii returns. With the pattern N'C.IV.%1', a group C.IV.01 matches while
        ' C.IV.02 does not. The outer WHERE leaves the 10000001 row untouched.
        sql = sql & vbCrLf & " Sent= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P  inner join conti on conti.idconto=P.idconto "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idprogettorendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  and  (conti.IdGruppi like N'C.IV.%1')"

        sql = sql & vbCrLf & "  and  exists "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D   "
        sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & "  )"
        ' Transactions that also touch the accounts from F_ProgettiCreditiOng or
        ' F_ProgettiDebiti_V_Ong are dropped. Those are the accounts RimbRicevuti and RimbAOng
        ' read below, so such a movement is kept out of Sent.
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

        sql = "" _
        & "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' SentD and SentA split Sent into its gross sides using the same filters: SentD sums Avere
        ' and SentA sums Dare. When no amount is NULL, Sent equals SentD minus SentA. For example,
        ' Avere 700 and Dare 100 over the matching legs give SentD 700, SentA 100 and Sent 600.
        sql = sql & vbCrLf & " SentD= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(AvereRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P  inner join conti on conti.idconto=P.idconto "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idprogettorendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  and  (conti.IdGruppi like N'C.IV.%1')"

        sql = sql & vbCrLf & "  and  exists "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D   "
        sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & "  )"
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

        sql = "" _
        & "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' SentA mirrors SentD line for line, except that it sums DareRendiconto.
        sql = sql & vbCrLf & " SentA= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P  inner join conti on conti.idconto=P.idconto "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idprogettorendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  and  (conti.IdGruppi like N'C.IV.%1')"

        sql = sql & vbCrLf & "  and  exists "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D   "
        sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "      and idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & "  )"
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

        '' ricevuto

        sql = "" _
        & "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' Ricevuto is the net Avere minus Dare of the project's Loco = 1 legs on the account
        ' F_ContoTransfers returns, dated before DataFine. It counts only transactions where some
        ' leg, of any project, posts to a C.IV. group ending in 2. Legs of the same transaction
        ' are found by the pair numerotransazione and idsede. IntroitiLoco is added to this total
        ' further on.
        sql = sql & vbCrLf & " Ricevuto= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P "
        sql = sql & vbCrLf & "  where  (idProgettoRendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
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
        ' Each of the four NOT EXISTS checks one number column of partitadoppiaCollegate
        ' (Numerotransazione, then 1, 2 and 3) for the current transaction and site, with a Form
        ' from the listed set. A transaction linked in any of the four positions is excluded. The
        ' Like pattern matches any Form that begins with TransfersHQCambia and ends with IE. The
        ' same block recurs in RicevutoD, RicevutoA and the 10000001 RimbRicevuti query.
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

        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "  where NOT (IdProgetto=10000001)"
        cn.Execute(sql)

        sql = "" _
        & "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' RicevutoD and RicevutoA are the gross Avere and Dare totals of exactly the legs Ricevuto
        ' nets. So, before IntroitiLoco is added, Ricevuto equals RicevutoD minus RicevutoA when
        ' no amount is NULL. For example, Avere 1200 and Dare 200 give 1200, 200 and 1000.
        sql = sql & vbCrLf & " RicevutoD= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(AvereRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P "
        sql = sql & vbCrLf & "  where  (idProgettoRendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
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
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "  where NOT (IdProgetto=10000001)"
        cn.Execute(sql)

        sql = "" _
        & "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' Only the summed column differs from RicevutoD: DareRendiconto instead of
        ' AvereRendiconto.
        sql = sql & vbCrLf & " RicevutoA= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P "
        sql = sql & vbCrLf & "  where  (idProgettoRendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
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
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "  where NOT (IdProgetto=10000001)"
        cn.Execute(sql)

        ' A correlated SUM that finds no legs yields NULL, not 0, so these transfer columns are
        ' set to 0 before any arithmetic reads them.
        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET Sent= 0 where Sent is null"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET SentD= 0 where SentD is null"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET SentA= 0 where SentA is null"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET Ricevuto= 0 where Ricevuto is null"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET RicevutoD= 0 where RicevutoD is null"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET RicevutoA= 0 where RicevutoA is null"
        cn.Execute(sql)


        ' IntroitiLoco must be non-NULL before the next statement, since NULL plus a number is
        ' NULL and would wipe out Ricevuto.
        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET IntroitiLoco= 0 where IntroitiLoco is null"
        cn.Execute(sql)

        ' Without a WHERE, this adds into every row: Ricevuto 400 and IntroitiLoco 150 become
        ' Ricevuto 550. For project rows, Ricevuto was rebuilt from the ledger just above, so the
        ' sum does not build up across runs.
        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET Ricevuto= Ricevuto+IntroitiLoco  "
        cn.Execute(sql)
        ''RimbAOng
        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' RimbAOng is the gross Dare of the project's Loco = 1 legs on the F_ProgettiDebiti_V_Ong
        ' account, dated before DataFine. It counts only transactions with a leg either in a C.IV.
        ' group ending in 2 or on an account whose contoreport is G09.99.0002. Unlike most
        ' columns, it neither excludes 10000001 legs nor has an outer WHERE, so every row,
        ' 10000001 included, gets a value.
        sql = sql & vbCrLf & " RimbAOng= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where  idProgettoRendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  and  idconto = " & F_ProgettiDebiti_V_Ong()
        sql = sql & vbCrLf & "  AND (Loco = 1)"
        sql = sql & vbCrLf & "   and  exists "
        sql = sql & vbCrLf & "   ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql = sql & vbCrLf & "   where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "   and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  ((conti.IdGruppi like N'C.IV.%2') OR (Conti.contoreport ='G09.99.0002')))"
        sql = sql & vbCrLf & "   )     "

        cn.Execute(sql)

        '' RimbAong


        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET RimbAong= 0 where RimbAOng is null"
        ' Sets RimbAOng to 0 for rows that found no legs.
        cn.Execute(sql)


        '' Rimb ricevuto

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' RimbRicevuti is the net Avere minus Dare on the F_ProgettiCreditiOng account, with no
        ' Loco or 10000001 restriction. It counts only transactions that also have a leg in a
        ' C.IV. group ending in 2 or on contoreport G09.99.0001. The 10000001 rows get a value
        ' here too, but a later statement overwrites it with a year and site based total.
        sql = sql & vbCrLf & " RimbRicevuti= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idProgettoRendiconto    = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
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

        '' Rimb ricevutoD

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' RimbRicevutiD and RimbRicevutiA are the gross Avere and Dare of the same legs, so
        ' RimbRicevuti equals RimbRicevutiD minus RimbRicevutiA when no amount is NULL. For
        ' example, Avere 300 and Dare 40 give 300, 40 and 260. Only the project rows keep this
        ' relation: the 10000001 rows get a new RimbRicevuti later, while their D and A stay as
        ' computed here.
        sql = sql & vbCrLf & " RimbRicevutiD= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(AvereRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idProgettoRendiconto    = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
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

        '' Rimb ricevutoA

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' Sums DareRendiconto; otherwise identical to RimbRicevutiD.
        sql = sql & vbCrLf & " RimbRicevutiA= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idProgettoRendiconto    = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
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
        ''RimbRicevuti


        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET RimbRicevuti= 0 where RimbRicevuti is null"
        ' These resets cover every row. The 10000001 rows' RimbRicevuti is recomputed later and
        ' set to 0 once more if NULL at the end.
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET RimbRicevutiD= 0 where RimbRicevutiD is null"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET RimbRicevutiA= 0 where RimbRicevutiA is null"
        cn.Execute(sql)

        ''Compensazioni

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' Compensazioni is the net Dare minus Avere of the project's Loco = 1 legs on either the
        ' F_ContoInvii or the F_IdContoTransitorio account. It counts only transactions that also
        ' post to the F_ContoCompensazioni account. The parentheses around the two idconto tests
        ' keep the OR from escaping the other AND conditions.
        sql = sql & vbCrLf & " Compensazioni= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P "
        sql = sql & vbCrLf & "  where  (idProgettoRendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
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

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' Here the letters follow the column names: CompensazioniD sums Dare and CompensazioniA
        ' sums Avere. This is the reverse of SentD and RicevutoD, which sum Avere. Compensazioni
        ' therefore equals CompensazioniD minus CompensazioniA when no amount is NULL; for
        ' example, Dare 500 and Avere 120 give 500, 120 and 380.
        sql = sql & vbCrLf & " CompensazioniD= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P "
        sql = sql & vbCrLf & "  where  (idProgettoRendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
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

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' Sums AvereRendiconto with the same filters as CompensazioniD.
        sql = sql & vbCrLf & " CompensazioniA= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(AvereRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P "
        sql = sql & vbCrLf & "  where  (idProgettoRendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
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

        ' Sets the three offset columns to 0 where no leg matched.
        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET Compensazioni= 0 where Compensazioni is null"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET CompensazioniD= 0 where CompensazioniD is null"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET CompensazioniA= 0 where CompensazioniA is null"
        cn.Execute(sql)

        ''LoanSent


        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' LoanSent is the gross Dare of the project's Loco = 1 legs on the
        ' F_ContoPrestitiAProgetti account before DataFine. Unlike the transfer columns, it checks
        ' no other leg of the transaction. With no outer WHERE the 10000001 row is also updated,
        ' but its inner filter contradicts itself, so it gets NULL.
        sql = sql & vbCrLf & " LoanSent= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idProgettoRendiconto  = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  AND idconto = " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & "  AND (Loco = 1)"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"

        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        ''LoanREc


        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' LoanRec is the gross Avere of the same legs, so loans sent and received stay in separate
        ' columns rather than being netted.
        sql = sql & vbCrLf & " LoanRec= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(AvereRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where  idProgettoRendiconto   = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  AND  (datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  and   idconto = " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & "  AND (Loco = 1)"
        sql = sql & vbCrLf & "  AND NOT (idprogettoRendiconto =  10000001)"

        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        ' PagRimbDonorLoco reads partitadoppia directly rather than the table named by
        ' NomeContabilità. It sums Dare of the project's Loco = 1 legs whose Badge matches a
        ' Contatti row, where IdTipoAnagrafica is 20. It also needs another leg of the transaction
        ' in a matching C.IV. group. The inner join drops legs without such a contact, and a Badge
        ' shared by several matching contacts counts the leg once for each.
        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        sql = sql & vbCrLf & " PagRimbDonorLoco= "
        sql = sql & vbCrLf & " (SELECT SUM(P.DareRendiconto) AS Speso"
        sql = sql & vbCrLf & "      FROM  partitadoppia AS P "
        sql = sql & vbCrLf & "      INNER JOIN Contatti C ON C.Badge=P.Badge"
        sql = sql & vbCrLf & "      WHERE "
        sql = sql & vbCrLf & "      (IdTipoAnagrafica=20 ) "
        sql = sql & vbCrLf & "      AND (Loco = 1)"
        sql = sql & vbCrLf & "      AND ( idProgettoRendiconto   = TempAnalisiProgettiValuta" & NomePc & ".IdProgetto) "
        sql = sql & vbCrLf & "      AND (datatransazione < " & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "      AND NOT (idprogettoRendiconto =  10000001)"
        sql = sql & vbCrLf & "   and  exists "
        sql = sql & vbCrLf & "   ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
        ' The pattern N'C.IV.%.2' requires a dot just before the final 2. So C.IV.01.2 matches but
        ' C.IV.012 does not, while the C.IV.%2 pattern used elsewhere accepts both.
        sql = sql & vbCrLf & "      and  (conti.IdGruppi like N'C.IV.%.2') )"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  where NOT (IdProgetto=10000001)"



        cn.Execute(sql)
        ''CostiExpat


        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' CostiExpat and the next four statements fill only the 10000001 rows. Each takes net
        ' EuroDepositi minus EuroPrelievi, the euro columns rather than the Rendiconto ones, of
        ' 10000001 legs with Loco = 1, IdSedeCompetenza equal to C_Sede and a transaction year
        ' equal to the row's Anno. Here the report code is V99.01.0001, and opening and closing
        ' transactions are excluded. No DataFine bound applies, and every 10000001 row uses the
        ' same C_Sede whatever its own idSede.
        sql = sql & vbCrLf & " CostiExpat= "
        sql = sql & vbCrLf & " (SELECT SUM(P.EuroDepositi - P.EuroPrelievi) AS Speso"
        sql = sql & vbCrLf & "      FROM  partitadoppia AS P "
        sql = sql & vbCrLf & "            INNER JOIN conti ON P.IDConto = conti.IdConto"
        sql = sql & vbCrLf & "            WHERE"
        sql = sql & vbCrLf & "              (conti.ContoReport = 'V99.01.0001')"
        sql = sql & vbCrLf & "              AND (IdProgettorendiconto= 10000001) "
        ' C_Sede is a Double concatenated into the SQL text, so a whole value such as 12 appears
        ' as 12.
        sql = sql & vbCrLf & "              AND (IdSedeCompetenza= " & C_Sede & ") "
        sql = sql & vbCrLf & "              AND (Loco=1) "
        ' Year(datatransazione) is compared with the row's Anno, so a leg dated in year N feeds
        ' only the row whose Anno is N, and rows for several years can sit side by side.
        sql = sql & vbCrLf & "              AND (Year(datatransazione) = TempAnalisiProgettiValuta" & NomePc & ".Anno)"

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
        ' Every grouped column is fixed by the WHERE, so at most one group exists. The scalar
        ' subquery returns one value, or no row, which leaves the column NULL.
        sql = sql & vbCrLf & "             GROUP BY Year(datatransazione) , IdProgettorendiconto, IdSedeCompetenza,Conti.ContoReport, Loco"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  where (IdProgetto=10000001)"

        cn.Execute(sql)


        ''CostiLocal

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' ExpLoco uses the same frame for contoreport B05.01.0004. Instead of the opening and
        ' closing exclusion, it requires another leg of the transaction in a C.IV. group ending in
        ' 2. Inside the EXISTS the name conti refers to the inner join, so the C.IV. test applies
        ' to the other leg's account, not to the B05 account.
        sql = sql & vbCrLf & " ExpLoco= "
        sql = sql & vbCrLf & " (SELECT SUM(P.EuroDepositi - P.EuroPrelievi) AS Speso"
        sql = sql & vbCrLf & "      FROM  partitadoppia AS P "
        sql = sql & vbCrLf & "            INNER JOIN conti ON P.IDConto = conti.IdConto"
        sql = sql & vbCrLf & "            WHERE"
        sql = sql & vbCrLf & "              (conti.ContoReport = 'B05.01.0004')"
        sql = sql & vbCrLf & "              AND (IdProgettorendiconto= 10000001) "
        sql = sql & vbCrLf & "              AND (IdSedeCompetenza= " & C_Sede & ") "
        sql = sql & vbCrLf & "              AND (Loco=1) "
        sql = sql & vbCrLf & "              AND (Year(datatransazione) = TempAnalisiProgettiValuta" & NomePc & ".Anno)"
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

        ''CostiLocalStaff


        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' CostiLocalStaff applies the CostiExpat filters to contoreport V99.03.0001. Its GROUP BY
        ' leaves out ContoReport, which changes nothing since a single code is selected.
        sql = sql & vbCrLf & " CostiLocalStaff= "
        sql = sql & vbCrLf & " (SELECT SUM(P.EuroDepositi - P.EuroPrelievi) AS Speso"
        sql = sql & vbCrLf & "      FROM  partitadoppia AS P "
        sql = sql & vbCrLf & "            INNER JOIN conti ON P.IDConto = conti.IdConto"
        sql = sql & vbCrLf & "            WHERE"
        sql = sql & vbCrLf & "              (conti.ContoReport = 'V99.03.0001')"
        sql = sql & vbCrLf & "              AND (IdProgettorendiconto= 10000001) "
        sql = sql & vbCrLf & "              AND (IdSedeCompetenza= " & C_Sede & ") "
        sql = sql & vbCrLf & "              AND (Loco=1) "
        sql = sql & vbCrLf & "              AND (Year(datatransazione) = TempAnalisiProgettiValuta" & NomePc & ".Anno)"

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

        ''CostiAltriLoco


        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' CostiAltriLoco takes two text ranges of report codes, and BETWEEN is inclusive and
        ' compares strings. So V99.04.0009 and V99.04.0020 fall inside, while V99.04.0018 falls in
        ' neither range; that code is instead one of those the 10000001 RimbRicevuti query
        ' accepts.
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
        sql = sql & vbCrLf & "              AND (Year(datatransazione) = TempAnalisiProgettiValuta" & NomePc & ".Anno)"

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
        ' Grouping without ContoReport merges all codes of both ranges into one total per year.
        ' Adding ContoReport here would give several groups and make the scalar subquery fail.
        sql = sql & vbCrLf & "             GROUP BY Year(datatransazione) , IdProgettorendiconto, IdSedeCompetenza, Loco"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  where (IdProgetto=10000001)"

        cn.Execute(sql)

        '' IntroitiOngL0co

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' IntroitiOngLoco reverses the sign to EuroPrelievi minus EuroDepositi, so a leg with
        ' Prelievi 300 and Depositi 50 adds 250. It keeps accounts with IdMastro 1 and one of four
        ' Z99.01 report codes. The year, site, Loco and opening and closing rules are the same as
        ' in CostiExpat.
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
        sql = sql & vbCrLf & "              AND (Year(datatransazione) = TempAnalisiProgettiValuta" & NomePc & ".Anno)"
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

        '' RimbRicevuto

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET"
        ' Recomputes RimbRicevuti for the 10000001 rows only, overwriting the earlier value. It
        ' takes the net Avere minus Dare of 10000001 legs on C.IV. groups or on report codes
        ' V99.04.0018 and Z99.01.0003, with Loco = 1 and year equal to the row's Anno. The
        ' transaction needs a leg on the F_ContoTransfers account, must not be linked through the
        ' listed transfer forms, and must not be an opening or closing entry. No DataFine bound
        ' applies.
        sql = sql & vbCrLf & " RimbRicevuti= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P inner join conti on conti.idconto=P.idconto"
        sql = sql & vbCrLf & "  where  (idProgettoRendiconto  = 10000001)"
        sql = sql & vbCrLf & "  AND  (conti.IdGruppi like N'C.IV.%' OR Conti.contoreport ='V99.04.0018' OR Conti.contoreport ='Z99.01.0003')"

        ' This is the only year-based total that follows the row's own idSede; the others above
        ' use the C_Sede argument.
        sql = sql & vbCrLf & "              AND (IdSedeCompetenza= TempAnalisiProgettiValuta" & NomePc & ".idSede) "
        sql = sql & vbCrLf & "              AND (Loco=1) "
        sql = sql & vbCrLf & "              AND (Year(datatransazione) = TempAnalisiProgettiValuta" & NomePc & ".Anno)"

        sql = sql & vbCrLf & "  AND  exists "
        sql = sql & vbCrLf & "      ("
        sql = sql & vbCrLf & "      select D.idconto from  " & NomeContabilità & " D     "
        sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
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

        ' Ricevuto and IntroitiLoco are set to 0 again right before the addition below, so that a
        ' NULL cannot make the sum NULL.
        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET Ricevuto= 0 where Ricevuto is null"
        cn.Execute(sql)

        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET IntroitiLoco= 0 where IntroitiLoco is null"
        cn.Execute(sql)

        ' Only the 10000001 rows receive this second addition. For them IntroitiLoco is always 0,
        ' because the IntroitiLoco query excludes 10000001 legs while matching on that same id, so
        ' their Ricevuto does not change.
        sql = "UPDATE TempAnalisiProgettiValuta" & NomePc & " SET Ricevuto= Ricevuto+IntroitiLoco  WHERE (IdProgetto=10000001)"
        cn.Execute(sql)
        ' In the closing block, each listed column holding NULL becomes 0, so readers of the table
        ' can add and compare columns without NULL checks. These statements pass their text
        ' straight to cn.Execute without setting sql, so if one fails, the error handler saves the
        ' previous query text instead.
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET TassoBudget=0 Where TassoBudget IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET Budget=0 Where Budget IS NULL")
        ' BudgetEuro is never computed in this routine; here it only has its NULLs replaced by 0.
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET BudgetEuro=0 Where BudgetEuro IS NULL")

        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET Speso=0 Where Speso IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET SpesoEl=0 Where SpesoEl IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET SpesoItalia=0 Where SpesoItalia IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET SpesoItalia=0 Where SpesoItalia IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET SpesoLoco=0 Where SpesoLoco IS NULL")

        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET Introiti=0 Where Introiti IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET IntroitiLoco=0 Where IntroitiLoco IS NULL")

        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET Sent=0 Where Sent IS NULL")

        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET Ricevuto=0 Where Ricevuto IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET RimbAOng=0 Where RimbAOng IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET RimbRicevuti=0 Where RimbRicevuti IS NULL")


        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET LoanRec=0 Where LoanRec IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET LoanSent=0 Where LoanSent IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET Compensazioni=0 Where Compensazioni IS NULL")

        ' RecuperoStruttura, AdvancedByNgo, RipartitoLoco and AltriDebitiLoco are not computed in
        ' this routine, nor are PagFornitoriLoco, PagDebitiLoco and AcquistiFornitoriLoco below;
        ' only their NULLs are replaced.
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET RecuperoStruttura=0 Where RecuperoStruttura IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET AdvancedByNgo=0 Where AdvancedByNgo IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET RipartitoLoco=0 Where RipartitoLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET AltriDebitiLoco=0 Where AltriDebitiLoco IS NULL")

        ' The year and site totals of the 10000001 rows are set to 0 where no group matched. In
        ' the project rows these columns are never written here, so they end at 0 if they were
        ' NULL.
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET CostiExpat=0 Where CostiExpat IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET ExpLoco=0 Where ExpLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET CostiLocalStaff=0 Where CostiLocalStaff IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET CostiAltriLoco=0 Where CostiAltriLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET IntroitiOngLoco=0 Where IntroitiOngLoco IS NULL")

        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET PagFornitoriLoco=0 Where PagFornitoriLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET PagDebitiLoco=0 Where PagDebitiLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET PagRimbDonorLoco=0 Where PagRimbDonorLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET AcquistiFornitoriLoco=0 Where AcquistiFornitoriLoco IS NULL")
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET PagRimbDonorLoco=0 Where PagRimbDonorLoco IS NULL")

        ' Negative PagFornitoriLoco values are clamped to 0: -120 becomes 0, while 0 and positive
        ' values stay as they are. This runs after the NULL reset, so NULL never reaches this
        ' test.
        cn.Execute("UPDATE TempAnalisiProgettiValuta" & NomePc & " SET PagFornitoriLoco=0 where PagFornitoriLoco <0")


        ' Exit Sub keeps normal completion from falling through into the error handler.
        Exit Sub
L0:

        ' Shows the database error text to the user, then passes the last built statement to
        ' SalvaInTxtComando.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' Resume Next returns to the statement after the one that failed, so the remaining updates
        ' and resets still run.
        Resume Next


    End Sub


End Module
