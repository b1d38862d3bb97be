' Rebuilds every row of AnalisiProgettiEuro in place by sending a fixed sequence of UPDATE
' statements over the shared ADODB connection cn. Each statement's text is built in the shared sql
' variable. The first statements copy budgets, exchange rates, percentages and euro sums from
' CONTI, progettitermine, PROGETTI, the ledger table named by NomeContabilità and the views whose
' names end in NomePc. A zero-fill pass then turns NULL columns into 0, and the last statements
' derive shares, forfait and balance columns from the stored values. The order matters because
' each derived column reads columns written earlier. On Error/Resume Next lets the remaining
' statements run after one fails.
Imports System.Data.SqlClient
Imports ADODB
Partial Module StampeBilanci1_14
    ''' <summary>
    ''' Takes no input from the ledger other than what the database holds. Every UPDATE has either
    ''' no WHERE or a fixed one, so all project rows are refreshed together. Each statement's effect
    ''' is committed as it runs, so a run that fails part-way leaves some columns recomputed and
    ''' others not.
    ''' </summary>
    Public Sub AggiornaTabelleAnalisiProgettiEuro(Optional ByRef Anno As Integer = 0)
        ' From here on, a failing cn.Execute jumps to errHand, which reports the failure and
        ' resumes at the next statement. The columns that statement would have set keep their
        ' previous values.
        On Error GoTo errHand
        ' Only the OngLocoCash step reads this value, where it becomes the year filter
        ' year(datatransazione) = Anno2.
        Dim Anno2 As Integer = Year(F_DataEsercizio())
        ' The sql variable is reassigned at the start of each block rather than appended to, so no
        ' earlier statement text leaks into the next one. The correlated subquery sums FirstBudget
        ' over the project's CONTI rows. With no matching rows, SUM gives NULL, which the
        ' zero-fill pass later turns into 0.
        sql = " UPDATE AnalisiProgettiEuro SET "
        sql = sql & vbCrLf & " Budget = (Select sum(FirstBudget) as Budget from CONTI where idprogetto "
        sql = sql & vbCrLf & "  = AnalisiProgettiEuro.IdProgetto)"
        cn.Execute(sql)
        sql = " UPDATE AnalisiProgettiEuro SET "
        sql = sql & vbCrLf & " BudgetRevision = (Select sum(Revisions) from CONTI where idprogetto "
        sql = sql & vbCrLf & "  = AnalisiProgettiEuro.IdProgetto)"
        cn.Execute(sql)
        ' This runs before the zero-fill pass, so a NULL Budget or BudgetRevision makes
        ' BudgetRevised NULL here. The zero-fill pass then sets it to 0.
        sql = " UPDATE AnalisiProgettiEuro SET BudgetRevised = Budget + BudgetRevision"
        cn.Execute(sql)
        ' This is a scalar subquery on progettitermine.id. If more than one row matches, the
        ' statement fails, the handler reports it, and TassoBudget keeps its old values.
        sql = " UPDATE AnalisiProgettiEuro SET "
        sql = sql & vbCrLf & " TassoBudget = (Select  TassoBudget  from progettitermine where  id  "
        sql = sql & vbCrLf & "  = AnalisiProgettiEuro.IdProgetto)"
        cn.Execute(sql)
        ' Converts the budget at the project's rate to two decimals, e.g. Budget 150000 with
        ' TassoBudget 1.2 gives 125000.00. The filter skips rows with a rate of 0, which avoids
        ' division by zero. A NULL rate makes the condition unknown, so those rows are skipped too
        ' and keep their previous BudgetEuro.
        sql = " UPDATE AnalisiProgettiEuro SET BudgetEuro = Round(Budget /Tassobudget,2) where not Tassobudget =0"
        cn.Execute(sql)
        sql = " UPDATE AnalisiProgettiEuro SET BudgetRevisionEuro = Round(BudgetRevision /Tassobudget,2) where not Tassobudget =0"
        cn.Execute(sql)
        ' If either euro part was left NULL by the rate filter above, the sum is NULL until the
        ' zero-fill pass.
        sql = " UPDATE AnalisiProgettiEuro SET BudgetRevisedEuro = BudgetEuro + BudgetRevisionEuro"
        cn.Execute(sql)
        ' PQuotaOng, PQuotaVal and PQuotaTerzi hold percentages taken from PROGETTI. They are
        ' divided by 100 when the Quota and Speso share columns are derived near the end.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " PQuotaOng= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "Select QuotaOng FROM PROGETTI where id "
        sql = sql & vbCrLf & "  = AnalisiProgettiEuro.IdProgetto)"
        cn.Execute(sql)

        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " PQuotaVal= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "Select QuotaVal FROM PROGETTI where id  "
        sql = sql & vbCrLf & "  = AnalisiProgettiEuro.IdProgetto)"
        cn.Execute(sql)

        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " PQuotaTerzi= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "Select QuotaTerzi FROM PROGETTI where id  "
        sql = sql & vbCrLf & "  = AnalisiProgettiEuro.IdProgetto)"
        cn.Execute(sql)
        ' Adds up QuotaForfait over every ContiForfait row attached to any of the project's
        ' accounts. The total is later used as a percentage to split BudgetRevisedEuro into
        ' ImponibileForfait and SpesoForfait.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " PForfait= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " SELECT   "
        sql = sql & vbCrLf & "  SUM(ContiForfait.QuotaForfait) AS Forfait"
        sql = sql & vbCrLf & "  FROM "
        sql = sql & vbCrLf & "  ContiForfait INNER JOIN"
        sql = sql & vbCrLf & "  conti ON ContiForfait.IDconto = conti.IdConto"
        sql = sql & vbCrLf & "  Where conti.idprogetto "
        sql = sql & vbCrLf & "  = AnalisiProgettiEuro.IdProgetto)"
        cn.Execute(sql)
        'This query calculate Expenditures from Grants eligible Amounts into datalog EuroDeposit Minus Euro Withdrawal
        'Where transaction date isin the project date from to date start date Prolongation - Date Stop
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " SpesoEl= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(EuroDepositi-Europrelievi) as eleggibile "
        sql = sql & vbCrLf & " from Partitadoppia P inner join progetti on P.idprogetto=progetti.id"
        ' BETWEEN includes both bounds, so movements dated exactly on the start date or on
        ' IdDateProroga are counted.
        sql = sql & vbCrLf & " where  datatransazione between Progetti.iddatestart and progetti.IdDateProroga"
        sql = sql & vbCrLf & " and (P.idprogetto= AnalisiProgettiEuro.IdProgetto)"
        ' Drops every ledger line whose transaction also carries a line on the opening account or
        ' on either closing account. A transaction is identified by the pair numerotransazione
        ' plus idsede. The three account ids are numbers returned by the helper functions and are
        ' pasted straight into the SQL text.
        sql = sql & vbCrLf & "  and (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "  and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "  and ("
        sql = sql & vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' Same net euro sum and the same opening/closing exclusion as SpesoEl, but without the
        ' project date window. Speso can therefore include movements outside the project period.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " Speso= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Select Sum(Eurodepositi-Europrelievi) as PagatoLoco from Partitadoppia P"
        sql = sql & vbCrLf & " where   "
        sql = sql & vbCrLf & " idprogetto =  AnalisiProgettiEuro.IdProgetto"
        sql = sql & vbCrLf & "  and (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "  and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "  and ("
        sql = sql & vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' Only the row with IdProgetto 10000001 is touched. Its Speso is recomputed over all its
        ' Partitadoppia lines with no opening/closing exclusion, replacing the value from the
        ' previous statement for that row only.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " Speso= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Select Sum(Eurodepositi-Europrelievi) as PagatoLoco from Partitadoppia P"
        sql = sql & vbCrLf & " where   "
        sql = sql & vbCrLf & " idprogetto =  AnalisiProgettiEuro.IdProgetto"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " where   "
        sql = sql & vbCrLf & " idprogetto =  10000001"
        cn.Execute(sql)
        ' For the row 10000001, SpesoEl is made equal to the Speso just computed, so that row's
        ' eligible spending has neither the date window nor the exclusion.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " SpesoEl= Speso"
        sql = sql & vbCrLf & " where   "
        sql = sql & vbCrLf & " idprogetto =  10000001"
        cn.Execute(sql)
        ' The view name is built by appending NomePc. Each machine's data therefore comes from its
        ' own view, and the statement fails, reported by the handler, if that view does not exist.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " SpesoLoco= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "Select SUM(PagatoLocoEuro) as PagatoLoco From VediLocoEuro" & NomePc
        sql = sql & vbCrLf & "  where  "
        sql = sql & vbCrLf & "  ( id  = AnalisiProgettiEuro.IdProgetto)"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' The subquery requires C.idprogetto to equal both the row's IdProgetto and 10000001. Only
        ' the row 10000001 can get a non-NULL sum; every other row gets NULL here and 0 after the
        ' zero-fill pass. The sum covers only withdrawals on accounts with idmastro 4 in the Anno2
        ' year.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " OngLocoCash= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  SELECT"
        sql = sql & vbCrLf & "    SUM(euroPrelievi)  AS Ripartito"
        sql = sql & vbCrLf & "   From "
        sql = sql & vbCrLf & "" & NomeContabilità & " C inner join conti on conti.idconto=c.idconto   "
        sql = sql & vbCrLf & "   Where "
        sql = sql & vbCrLf & "   C.idprogetto  =  AnalisiProgettiEuro.IdProgetto"
        sql = sql & vbCrLf & "   and C.idprogetto = 10000001 "
        sql = sql & vbCrLf & "   and Conti.idmastro = 4 "
        sql = sql & vbCrLf & "   and year(datatransazione) = " & Anno2
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' Every row first gets its value from the per-machine supplier view. The next statement
        ' then replaces the value for the row 10000001 only.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " FornitoriLoco= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "Select SUM(PagatoLocoEuro) as PagatoLoco From VediFornitoriPagatiLocoEuro" & NomePc
        sql = sql & vbCrLf & " where  id   "
        sql = sql & vbCrLf & "  = AnalisiProgettiEuro.IdProgetto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' For the row 10000001, FornitoriLoco becomes the net ledger sum for contact 10000001,
        ' provided that contact has idstato above 1. Only transactions with a line on an idmastro
        ' 3 account whose IdGruppi matches 'C.IV.%.2' count. For example, 'C.IV.3.2' matches and
        ' 'C.IV.3.1' does not.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " FornitoriLoco= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "Select SUM(EuroDepositi-Europrelievi) as PagatoLoco "
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & " inner join contatti on contatti.idcontatto =  P.idcontatto"
        sql = sql & vbCrLf & " where  P.idcontatto >0 and contatti.idstato > 1 and  P.idcontatto =10000001"
        sql = sql & vbCrLf & " and  (  EXISTS ("
        sql = sql & vbCrLf & "     SELECT  c.idconto FROM  " & NomeContabilità & " AS C "
        sql = sql & vbCrLf & "     INNER JOIN conti ON c.IDConto = conti.IdConto"
        sql = sql & vbCrLf & "     left JOIN contatti "
        sql = sql & vbCrLf & "     ON C.IDcontatto = contatti.IDcontatto"
        sql = sql & vbCrLf & "     where (((IdGruppi Like N'C.IV.%.2') AND (idmastro = 3))  )"
        sql = sql & vbCrLf & "     and  "
        sql = sql & vbCrLf & "     ( P.NumeroTransazione = c.NumeroTransazione"
        sql = sql & vbCrLf & "     AND  P.IdSede = c.IdSede )"
        sql = sql & vbCrLf & "     ))"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " where   AnalisiProgettiEuro.IdProgetto = 10000001"
        cn.Execute(sql)
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " ExpLoco= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "Select SUM(PagatoLocoEuro) as PagatoLoco From VediExpLocoEuro" & NomePc
        sql = sql & vbCrLf & " where  id   "
        sql = sql & vbCrLf & "  = AnalisiProgettiEuro.IdProgetto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' Replaces ExpLoco on the row 10000001 only. It sums ledger lines whose contact has
        ' idstato exactly 1 and whose idprogettorendiconto is strictly greater than 10000001. The
        ' transaction must also have a line on an idmastro 3 account with IdGruppi like
        ' 'C.IV.%.2'. Other rows keep the view value computed just above.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " ExpLoco= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "Select SUM(Eurodepositi-Europrelievi) as PagatoLoco "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & "" & NomeContabilità & " AS P"
        sql = sql & vbCrLf & " inner join contatti on contatti.idcontatto =  P.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & " P.idcontatto >0 and contatti.idstato = 1 and idprogettorendiconto > 10000001"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & "EXISTS"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " SELECT  c.idconto FROM  " & NomeContabilità & " AS C "
        sql = sql & vbCrLf & " INNER JOIN conti ON c.IDConto = conti.IdConto"
        sql = sql & vbCrLf & " left JOIN contatti "
        sql = sql & vbCrLf & " ON C.IDcontatto = contatti.IDcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ((IdGruppi Like N'C.IV.%.2') AND (idmastro = 3)) "
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  P.NumeroTransazione = c.NumeroTransazione"
        sql = sql & vbCrLf & " AND  P.IdSede = c.IdSede "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " ))"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " where   AnalisiProgettiEuro.IdProgetto = 10000001"
        cn.Execute(sql)
        ' LoanRec and LoanSent read the same account, F_ContoPrestitiAProgetti. LoanRec sums its
        ' withdrawals and LoanSent its deposits. Both are matched by idProgettoRendiconto, not
        ' idprogetto, so lines count toward the project they are reported under.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " LoanRec= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "select sum(euroPrelievi) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & " where  idProgettoRendiconto  "
        sql = sql & vbCrLf & "  = AnalisiProgettiEuro.IdProgetto"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  idconto = " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " LoanSent= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "select sum(EuroDepositi) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idProgettoRendiconto  "
        sql = sql & vbCrLf & "  = AnalisiProgettiEuro.IdProgetto)"
        sql = sql & vbCrLf & " AND idconto = " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' RimbAOng, RimbRicevuti, Sent and Ricevuto share one pattern. Each sums lines on a single
        ' account attributed to the project, and keeps a line only if its transaction also has a
        ' line on an account whose IdGruppi starts with 'C.IV.'.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " RimbAOng= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(EuroDepositi -euroPrelievi) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where  idProgettoRendiconto  = AnalisiProgettiEuro.IdProgetto"
        sql = sql & vbCrLf & "  and  idconto = " & F_ProgettiDebiti_V_Ong()
        sql = sql & vbCrLf & "   and  exists "
        sql = sql & vbCrLf & "   ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql = sql & vbCrLf & "   where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "   and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  (conti.IdGruppi like N'C.IV.%'))"
        sql = sql & vbCrLf & "   )     "
        cn.Execute(sql)

        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " RimbRicevuti= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(EuroDepositi -euroPrelievi) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idProgettoRendiconto    = AnalisiProgettiEuro.IdProgetto)"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  idconto = " & F_ProgettiCreditiOng()
        sql = sql & vbCrLf & "   and  exists "
        sql = sql & vbCrLf & "   ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql = sql & vbCrLf & "   where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "   and D.idsede = P.IdSede"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  (conti.IdGruppi like N'C.IV.%')"
        sql = sql & vbCrLf & "   )     "
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " Sent= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " select sum(EuroDepositi -euroPrelievi) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idProgettoRendiconto  = AnalisiProgettiEuro.IdProgetto)"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & "   and  exists "
        sql = sql & vbCrLf & "   ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql = sql & vbCrLf & "   where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "   and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  (conti.IdGruppi like N'C.IV.%'))"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' The sign is reversed compared with Sent. Withdrawals of 500 and deposits of 200 on
        ' F_ContoTransfers give Ricevuto 300.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " Ricevuto= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(euroPrelievi-EuroDepositi) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where  (idProgettoRendiconto  = AnalisiProgettiEuro.IdProgetto)"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  idconto = " & F_ContoTransfers()
        sql = sql & vbCrLf & "   and  exists "
        sql = sql & vbCrLf & "   ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql = sql & vbCrLf & "   where D.numerotransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "   and D.idsede = P.IdSede  "
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  (conti.IdGruppi like N'C.IV.%'))"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " Introiti= "
        sql = sql & vbCrLf & " ("
        ' Nome_Azienda is lower-cased before the Like test, so the match ignores case, and the
        ' surrounding asterisks let the pattern appear anywhere in the name. When it matches, only
        ' withdrawals are summed and a C.IV.% counterpart line is required. Otherwise the net of
        ' withdrawals minus deposits is summed with no counterpart filter.
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            sql = sql & vbCrLf & " select sum(euroPrelievi) as pagatoloco"
        Else
            sql = sql & vbCrLf & " select sum(euroPrelievi  - EuroDepositi) as pagatoloco"
        End If
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idprogettorendiconto  = AnalisiProgettiEuro.IdProgetto)"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  idconto= " & F_AvereIntroitiDonor()
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            sql = sql & vbCrLf & "   and  exists "
            sql = sql & vbCrLf & "   ("
            sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
            sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
            sql = sql & vbCrLf & "      and  (conti.IdGruppi like N'C.IV.%'))"
        End If
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' Same two variants as Introiti on the same F_AvereIntroitiDonor account. In the matching
        ' variant, however, the counterpart must be on an account whose IdGruppi matches
        ' 'C.IV.%.2'.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " IntroitiLoco= "
        sql = sql & vbCrLf & " ("
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            sql = sql & vbCrLf & " select sum(euroPrelievi) as pagatoloco"
        Else
            sql = sql & vbCrLf & " select sum(euroPrelievi  - EuroDepositi) as pagatoloco"
        End If
        sql = sql & vbCrLf & "  from " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idprogettorendiconto  = AnalisiProgettiEuro.IdProgetto)"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  idconto= " & F_AvereIntroitiDonor()
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            sql = sql & vbCrLf & "   and  exists "
            sql = sql & vbCrLf & "   ("
            sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
            sql = sql & vbCrLf & "      where D.numerotransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & "      and D.idsede = P.IdSede  "
            sql = sql & vbCrLf & "      and  (conti.IdGruppi like N'C.IV.%.2'))"
        End If
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' Counts lines attributed to the project whose contact has idstato above 1. Their
        ' transaction must have another line on an account with IdGruppi like 'C.IV.%.1'. The
        ' idtransazione test stops a line from qualifying through itself.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " ForLocoDaHQ= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  select sum(EuroDepositi-euroPrelievi) as pagatoloco"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " C inner join contatti on C.idcontatto=contatti.idcontatto"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idProgettoRendiconto= AnalisiProgettiEuro.IdProgetto)"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  (contatti.idstato> 1)"
        sql = sql & vbCrLf & "   and  exists "
        sql = sql & vbCrLf & "   ("
        sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql = sql & vbCrLf & "   where D.numerotransazione =C.NumeroTransazione"
        sql = sql & vbCrLf & "   and D.idsede =C.IdSede"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  (conti.IdGruppi like N'C.IV.%.1')"
        sql = sql & vbCrLf & "  and not "
        sql = sql & vbCrLf & "  (d.idtransazione=c.idtransazione))"
        sql = sql & vbCrLf & "   )     "
        cn.Execute(sql)
        ' Joins the allocation rows in PartitaDoppiaRipartizioni to the ledger lines of the same
        ' transaction and sede, and leaves out the two transitory accounts. Inside EXISTS the
        ' alias P names a fresh ledger copy, so that test looks at the origin transaction's lines.
        ' It keeps the allocation when any origin line has a contact with idstato above 1 or
        ' IdSedeAmm above 1.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " RipartitoLoco= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "   SELECT"
        sql = sql & vbCrLf & "   SUM(EuroDepositi - euroPrelievi)  AS Ripartito"
        sql = sql & vbCrLf & "   From"
        sql = sql & vbCrLf & "   PartitaDoppiaRipartizioni"
        sql = sql & vbCrLf & "   INNER JOIN  " & NomeContabilità & " AS P  ON  PartitaDoppiaRipartizioni.NumeroTransazione =  P.NumeroTransazione and "
        sql = sql & vbCrLf & "   PartitaDoppiaRipartizioni.idsede =  P.idsede"
        sql = sql & vbCrLf & "   Where "
        sql = sql & vbCrLf & "    ( P.idProgettoRendiconto  = AnalisiProgettiEuro.IdProgetto)"
        sql = sql & vbCrLf & "   and (Not ( P.idconto = " & F_IdContoTransitorioE() & "))"
        sql = sql & vbCrLf & "   and (Not ( P.idconto = " & F_IdContoTransitorio() & "))"
        sql = sql & vbCrLf & "   and exists "
        sql = sql & vbCrLf & "   ("
        sql = sql & vbCrLf & "    select  P.idcontatto from  " & NomeContabilità & " P  inner join contatti on contatti.idcontatto= P.idcontatto   "
        sql = sql & vbCrLf & "   where  P.numerotransazione =PartitaDoppiaRipartizioni.NumeroTransazioneOrigine"
        sql = sql & vbCrLf & "   and  P.idsede =PartitaDoppiaRipartizioni.IdSedeOrigine"
        sql = sql & vbCrLf & "  and    "
        sql = sql & vbCrLf & "  ((contatti.Idstato>1)"
        sql = sql & vbCrLf & "  OR    "
        sql = sql & vbCrLf & "  ( P.IdSedeAmm>1))"
        sql = sql & vbCrLf & "    )     "
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' SpesoLocoDeb, SpesoLocoOther and FondoApportoONG are plain per-project sums over the
        ' per-machine views, matched on the view's id column.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " SpesoLocoDeb= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "select sum(PagatoLocoEuro) as eleggibile from VediFornitoriLocoEuro" & NomePc
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (id= AnalisiProgettiEuro.IdProgetto)"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " SpesoLocoOther= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "select sum(PagatoLocoEuro) as eleggibile from VediAltriLocoEuro" & NomePc
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (id= AnalisiProgettiEuro.IdProgetto)"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " FondoApportoONG= "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "select sum(FondoApportoONG) as eleggibile from EstrazioneFondoApportoOngEuro" & NomePc
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (id= AnalisiProgettiEuro.IdProgetto)"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' Every SUM and scalar subquery above yields NULL when nothing matches, and NULL in any
        ' operand makes the arithmetic below NULL. These statements therefore set the columns to 0
        ' first, and they must stay ahead of the derivations that follow.
        cn.Execute("UPDATE AnalisiProgettiEuro SET Budget=0 Where Budget IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET BudgetRevision=0 Where BudgetRevision IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET BudgetRevised=0 Where BudgetRevised IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET TassoBudget=0 Where TassoBudget IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET BudgetEuro=0 Where BudgetEuro IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET BudgetRevisionEuro=0 Where BudgetRevisionEuro IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET BudgetRevisedEuro=0 Where BudgetRevisedEuro IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET PQuotaong=0 Where PQuotaong IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET PQuotaVal=0 Where PQuotaVal IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET PQuotaTerzi=0 Where PQuotaTerzi IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET PQuotaTerzi=0 Where PQuotaTerzi IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET ImponibileForfait=0 Where ImponibileForfait IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET PForfait=0 Where PForfait IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET Speso=0 Where Speso IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET SpesoForfait=0 Where SpesoForfait IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET SpesoItalia=0 Where SpesoItalia IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET SpesoLoco=0 Where SpesoLoco IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET QuotaVal=0 Where QuotaVal IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET QuotaOng=0 Where QuotaOng IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET QuotaTerzi=0 Where QuotaTerzi IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET OngLocoCash=0 Where OngLocoCash IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET Sent=0 Where Sent IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET Ricevuto=0 Where Ricevuto IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET SaldoRicevuti=0 Where SaldoRicevuti IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET RimbAOng=0 Where RimbAOng IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET RimbRicevuti=0 Where RimbRicevuti IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET LoanRec=0 Where LoanRec IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET LoanSent=0 Where LoanSent IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET AtDisposal=0 Where AtDisposal IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET SaldoCash=0 Where SaldoCash IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET SaldoBank=0 Where SaldoBank IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET SaldoDebitiFornitori=0 Where SaldoDebitiFornitori IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET ForLocoDaHQ=0 Where ForLocoDaHQ IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET BankLoco=0 Where BankLoco IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET SafeLoco=0 Where SafeLoco IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET FornitoriLoco=0 Where FornitoriLoco IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET AltriDebitiLoco=0 Where AltriDebitiLoco IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET ExpLoco=0 Where ExpLoco IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET SaldoDisponibileLoco=0 Where SaldoDisponibileLoco IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET FondoApportoONG=0 Where FondoApportoONG IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET DebitiSad=0 Where DebitiSad IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET Introiti=0 Where Introiti IS NULL")
        cn.Execute("UPDATE AnalisiProgettiEuro SET RipartitoLoco=0 Where RipartitoLoco IS NULL")
        ' For example, Speso 10000 and SpesoLoco 3500 give SpesoItalia 6500.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " SpesoItalia= "
        sql = sql & vbCrLf & " Speso- SpesoLoco"
        cn.Execute(sql)
        ' The shares of the revised euro budget are rounded to two decimals. For example,
        ' BudgetRevisedEuro 200000 with PQuotaOng 15 gives QuotaOng 30000.00.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " QuotaOng=Round(BudgetRevisedEuro *PQuotaOng / 100, 2)"
        cn.Execute(sql)
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " QuotaVal=Round(BudgetRevisedEuro *PQuotaVal / 100, 2)"
        cn.Execute(sql)
        ' SpesoVal and SpesoTerzi apply the same percentages to eligible spending SpesoEl instead
        ' of the budget. For example, SpesoEl 90000 with PQuotaTerzi 5 gives SpesoTerzi 4500.00.
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " SpesoVal=Round(SpesoEl *PQuotaVal / 100, 2)"
        cn.Execute(sql)
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " QuotaTerzi=Round(BudgetRevisedEuro *PQuotaTerzi / 100, 2)"
        cn.Execute(sql)
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " SpesoTerzi=Round(SpesoEl *PQuotaTerzi / 100, 2)"
        cn.Execute(sql)

        ' PForfait is the forfait percentage. With BudgetRevisedEuro 200000 and PForfait 7,
        ' ImponibileForfait is 186000.00 and the next statement gives SpesoForfait 14000.00.
        sql = " UPDATE AnalisiProgettiEuro SET "
        sql = sql & vbCrLf & " ImponibileForfait = Round((BudgetRevisedEuro) * (100-PForfait)/100,2)"
        cn.Execute(sql)
        sql = "UPDATE AnalisiProgettiEuro SET"
        sql = sql & vbCrLf & " SpesoForfait=BudgetRevisedEuro-ImponibileForfait"
        cn.Execute(sql)
        cn.Execute("UPDATE AnalisiProgettiEuro SET ExpendituresFromGrants=BudgetRevisedEuro-QuotaOng")
        cn.Execute("UPDATE AnalisiProgettiEuro SET AtDisposal=Ricevuto+LoanRec-LoanSent-RimbAOng-ExpLoco-RipartitoLoco")
        ' For example, SaldoRicevuti 40000 less SpesoLocoCash 5000, FornitoriLoco 3000,
        ' ForLocoDaHQ 2000, SpesoLocoOther 1000 and SpesoLocoDeb 500 gives 28500.
        cn.Execute("UPDATE AnalisiProgettiEuro SET SaldoDisponibileLoco=SaldoRicevuti-SpesoLocoCash-FornitoriLoco-ForLocoDaHQ-SpesoLocoOther-SpesoLocoDeb ")
        cn.Execute("UPDATE AnalisiProgettiEuro SET RecuperoStruttura=BudgetRevisedEuro-QuotaOng")
        ' For example, Introiti 100000, SpesoEl 90000, QuotaOng 10000, SpesoTerzi 5000 and
        ' SpesoVal 0 give 100000 - 75000 = 25000.
        cn.Execute("UPDATE AnalisiProgettiEuro SET PayableToDonor=Introiti-(SpesoEl-QuotaOng-SpesoTerzi-SpesoVal)")
        ' With the same figures and BudgetRevisedEuro 200000, the result is 200000 - 100000 -
        ' 10000 - 5000 - 0 = 85000.
        cn.Execute("UPDATE AnalisiProgettiEuro SET ReceivableFromDonor=BudgetRevisedEuro-Introiti-QuotaOng-SpesoTerzi-SpesoVal")
        ' Negative when income received exceeds total spending.
        cn.Execute("UPDATE AnalisiProgettiEuro SET AdvancedByNgo=Speso-Introiti")
        ' This is the AtDisposal value left in the row when the method ends. For example, Ricevuto
        ' 50000 + LoanRec 5000 - LoanSent 2000 - RimbAOng 1000 + RimbRicevuti 500 - ExpLoco 3000 -
        ' RipartitoLoco 4000 = 45500.
        cn.Execute("UPDATE AnalisiProgettiEuro SET AtDisposal =  Ricevuto+LoanRec- LoanSent-RimbAOng +RimbRicevuti-ExpLoco-RipartitoLoco ")

        ' Without this exit, the normal path would fall into errHand and show an empty message
        ' box.
        Exit Sub
errHand:
        ' Each failure shows its own message box and the run then carries on. A run with several
        ' failing statements therefore stops at one dialog per failure.
        MsgBox(Err.Description)
        ' Resumes at the statement after the one that failed. The handler stays active, so every
        ' later failure also comes back here.
        Resume Next
    End Sub
End Module
