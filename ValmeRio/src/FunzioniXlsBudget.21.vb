' Builds an Excel report of project budget lines against spending. It drops and recreates a work
' table for this computer, fills it from projects, accounts and ledger postings, then exports it
' to a workbook with grouped subtotals. The steps run in a fixed order: create the table, insert
' one row per budget account, add and fill one pair of spent columns per year, compute OverSpent,
' then read the table twice, first for the headings and then for the data. The connection cn, the
' sql string, the Excel object MyXl and the recordset rrcd1 are shared by every step. After the
' table drop, a statement that fails is reported and skipped rather than stopping the export.
Partial Module FunzioniXlsBudget
    ''' <summary>
    ''' Anno sets the earliest project end year kept and the first year that gets its own spent
    ''' columns. DataTemp is the cut-off for cumulative spending and picks the forecast year. C_Sede
    ''' limits the report to one branch. Each filter applies only when IsNt returns False for its
    ''' argument.
    ''' </summary>
    Sub CreaVistaContiEBudget(ByVal Anno As Integer, ByVal DataTemp As Date, ByVal C_Sede As Double)

        ' Errors are ignored at this point so that dropping a table that does not exist yet does
        ' not stop the report; the L0 handler takes over before the CREATE.
        On Error Resume Next

        ' /////////////////////////////  LISTA DEI PROGETTI CON RELATIVO BUDGET /////////////////////////////////
        ' /////////////////////////////  LISTA DEI PROGETTI CON RELATIVO BUDGET /////////////////////////////////
        ' /////////////////////////////  LISTA DEI PROGETTI CON RELATIVO BUDGET /////////////////////////////////
        ' /////////////////////////////  LISTA DEI PROGETTI CON RELATIVO BUDGET /////////////////////////////////
        ' /////////////////////////////  LISTA DEI PROGETTI CON RELATIVO BUDGET /////////////////////////////////

        sql = "DROP TABLE  ListaCheck" & NomePc
        ' The table name carries NomePc, so each value of NomePc has its own work table, and this
        ' drop-then-create touches only that one.
        cn.Execute(sql)

        'crea vista dei conti spesti  pagabili e jolly  diversi dalla Apertura Vecchia e nuova 
        On Error GoTo L0
        ' Id is an identity and every other column is nullable, so the INSERT below can leave Id
        ' and OverSpent out of its column list.
        sql = " CREATE TABLE ListaCheck" & NomePc
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "Id int NOT NULL IDENTITY (1, 1)"
        sql = sql & vbCrLf & ", Sede nvarchar(50) NULL"
        sql = sql & vbCrLf & ", Donor nvarchar(20) NULL"
        sql = sql & vbCrLf & ", Progetto nvarchar(30) NULL"
        sql = sql & vbCrLf & ", DateStart smalldatetime NULL"
        sql = sql & vbCrLf & ", dateEnd smalldatetime NULL"
        sql = sql & vbCrLf & ", Curr nvarchar(5) NULL"
        sql = sql & vbCrLf & ", TassoBudget decimal(18, 6) NULL"
        sql = sql & vbCrLf & ", ContoReport nvarchar(40) NULL"
        sql = sql & vbCrLf & ", NomeConto nvarchar(100) NULL"
        sql = sql & vbCrLf & ", Account nvarchar(20) NULL"
        sql = sql & vbCrLf & ", BudgetItem nvarchar(20) NULL"
        sql = sql & vbCrLf & ", Dettagli nvarchar(50) NULL"
        sql = sql & vbCrLf & ", IdConto int NULL"
        sql = sql & vbCrLf & ", Budget decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", Spent decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", BudgetEuro decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", SpentCurr decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", SpentEuro decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", OverSpent decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", Prev decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", PrevTot decimal(18, 2) NULL"
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        ' The SELECT below must list its columns in the same order as this list, because INSERT
        ' matches them by position; the SELECT's aliases have no effect here.
        sql = " INSERT INTO ListaCheck" & NomePc
        sql = sql & vbCrLf & "           (Sede"
        sql = sql & vbCrLf & "           ,Donor"
        sql = sql & vbCrLf & "           ,Progetto"
        sql = sql & vbCrLf & "           ,DateStart"
        sql = sql & vbCrLf & "           ,dateEnd"
        sql = sql & vbCrLf & "           ,Curr"
        sql = sql & vbCrLf & "           ,TassoBudget"
        sql = sql & vbCrLf & "           ,ContoReport"
        sql = sql & vbCrLf & "           ,NomeConto"
        sql = sql & vbCrLf & "           ,Account"
        sql = sql & vbCrLf & "           ,BudgetItem"
        sql = sql & vbCrLf & "           ,Dettagli"
        sql = sql & vbCrLf & "           ,IdConto"
        sql = sql & vbCrLf & "           ,Budget"
        sql = sql & vbCrLf & "           ,Spent"
        sql = sql & vbCrLf & "           ,BudgetEuro"
        sql = sql & vbCrLf & "           ,SpentCurr"
        sql = sql & vbCrLf & "           ,SpentEuro"
        sql = sql & vbCrLf & "           ,Prev"
        sql = sql & vbCrLf & "           , PrevTot"
        sql = sql & vbCrLf & "           )"
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " elencosedi.Città AS Branch"
        sql = sql & vbCrLf & ", Finanziatore.Finanziatore AS Donor"
        sql = sql & vbCrLf & ", progetti.TitoloBreve AS Project"
        sql = sql & vbCrLf & ", progetti.IdDateStart as [Date Start]"
        sql = sql & vbCrLf & ", progetti.IdDateProroga As [Date End]"
        sql = sql & vbCrLf & ", valute.Descrizione AS Curr"
        sql = sql & vbCrLf & ", progettitermine.TassoBudget As [Exc.Rate]"
        sql = sql & vbCrLf & ", conti.ContoReport"
        sql = sql & vbCrLf & ", conti.NomeConto AS [Budget Line]"
        Dim Lung1 As Long
        Dim Lung2 As Long
        Dim Lung3 As Long
        ' Account is the leading part of BudgetItem, with length Mastro_lungo plus Conto_lungo
        ' plus one. For example, if they returned 2 and 3, Account would be the first 6 characters
        ' of the sub-account code.
        Lung1 = Mastro_lungo()
        Lung2 = Lung1 + Conto_lungo() + 1
        Lung3 = Lung2
        sql = sql & vbCrLf & ", Left(gruppicoge.BudgetItem, " & Lung3 & ") AS Account"
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem AS SubAccount"
        sql = sql & vbCrLf & ", gruppicoge.Dettagli AS Description"
        sql = sql & vbCrLf & ", Conti.idconto"
        sql = sql & vbCrLf & ", (conti.FirstBudget+ conti.Revisions) as Budget"
        ' lo SPENT lo rileva solamente da quando è aperta la sede in modo che sia corretto comparare con prev
        sql = sql & vbCrLf & ", (SELECT SUM(DareRendiconto - AvereRendiconto) AS Spent"
        sql = sql & vbCrLf & "            FROM   partitadoppia AS P"
        sql = sql & vbCrLf & "            WHERE (IDConto = conti.IdConto) "
        ' Only postings dated before the literal that MinoreStringaData builds from DataTemp are
        ' counted. The NOT EXISTS drops every line of a transaction, matched on NumeroTransazione
        ' and IdSede, that also posts to any of the accounts returned by Id_contoChiusuraE,
        ' Id_contoChiusuraP or Id_contoApertura, so those whole transactions stay out of the sum.
        sql = sql & vbCrLf & "                AND DataTransazione <" & MinoreStringaData(DataTemp)

        sql = sql & vbCrLf & "                AND (NOT EXISTS"
        sql = sql & vbCrLf & "                        (SELECT IDConto"
        sql = sql & vbCrLf & "                        FROM   partitadoppia AS B"
        sql = sql & vbCrLf & "                        WHERE (NumeroTransazione = P.NumeroTransazione) "
        sql = sql & vbCrLf & "                        AND (IdSede = P.IdSede) "
        sql = sql & vbCrLf & "                        AND "
        sql = sql & vbCrLf & "                        (IDConto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoApertura() & ")"
        sql = sql & vbCrLf & "                      ))"
        ' SUM over no rows gives NULL, so an account with no qualifying postings gets a NULL
        ' Spent, not zero.
        sql = sql & vbCrLf & " ) AS Spent"

        ' Converts the budget to euro by dividing by the project's budget rate, so 12000 at rate
        ' 1.2 gives 10000. A zero rate would divide by zero, so in that case the budget is copied
        ' unchanged.
        sql = sql & vbCrLf & ", Case when progettitermine.TassoBudget =0 then (conti.FirstBudget+ conti.Revisions) else (conti.FirstBudget+ conti.Revisions)/progettitermine.TassoBudget END as BudgetEuro"



        ' SpentCurr uses exactly the same subquery as Spent, so the two columns always hold equal
        ' values.
        sql = sql & vbCrLf & ", (SELECT SUM(DareRendiconto - AvereRendiconto) AS Spent"
        sql = sql & vbCrLf & "            FROM   partitadoppia AS P"
        sql = sql & vbCrLf & "            WHERE (IDConto = conti.IdConto) "
        sql = sql & vbCrLf & "                AND DataTransazione <" & MinoreStringaData(DataTemp)
        sql = sql & vbCrLf & "                AND (NOT EXISTS"
        sql = sql & vbCrLf & "                        (SELECT IDConto"
        sql = sql & vbCrLf & "                        FROM   partitadoppia AS B"
        sql = sql & vbCrLf & "                        WHERE (NumeroTransazione = P.NumeroTransazione) "
        sql = sql & vbCrLf & "                        AND (IdSede = P.IdSede) "
        sql = sql & vbCrLf & "                        AND "
        sql = sql & vbCrLf & "                        (IDConto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoApertura() & ")"
        sql = sql & vbCrLf & "                      ))"
        sql = sql & vbCrLf & " ) AS [Spent Curr]"
        ' SpentEuro keeps the same date and transaction filters but sums the euro amounts,
        ' eurodepositi minus europrelievi.
        sql = sql & vbCrLf & ", (SELECT SUM(eurodepositi - europrelievi) AS Spent"
        sql = sql & vbCrLf & "            FROM   partitadoppia AS P"
        sql = sql & vbCrLf & "            WHERE (IDConto = conti.IdConto) "
        sql = sql & vbCrLf & "                AND DataTransazione <" & MinoreStringaData(DataTemp)
        sql = sql & vbCrLf & "                AND (NOT EXISTS"
        sql = sql & vbCrLf & "                        (SELECT IDConto"
        sql = sql & vbCrLf & "                        FROM   partitadoppia AS B"
        sql = sql & vbCrLf & "                        WHERE (NumeroTransazione = P.NumeroTransazione) "
        sql = sql & vbCrLf & "                        AND (IdSede = P.IdSede) "
        sql = sql & vbCrLf & "                        AND "
        sql = sql & vbCrLf & "                        (IDConto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoApertura() & ")"
        sql = sql & vbCrLf & "                      ))"
        sql = sql & vbCrLf & " ) AS [Spent Euro]"


        ' Prev sums the twelve monthly forecast figures for the calendar year of DataTemp only,
        ' while PrevTot sums them over every year stored for the account. A NULL in any month
        ' makes that row's total NULL, and SUM then skips that row.
        sql = sql & vbCrLf & ", (SELECT SUM(Mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12) AS Spent"
        sql = sql & vbCrLf & "            FROM   PrevisionaleAnno AS P2"
        sql = sql & vbCrLf & "            WHERE (IDConto = conti.IdConto) "
        sql = sql & vbCrLf & "                AND Anno =" & Year(DataTemp)
        sql = sql & vbCrLf & " ) AS [Prev Curr]"
        sql = sql & vbCrLf & ", (SELECT SUM(Mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12) AS Spent"
        sql = sql & vbCrLf & "            FROM   PrevisionaleAnno AS P1"
        sql = sql & vbCrLf & "            WHERE (IDConto = conti.IdConto) "
        sql = sql & vbCrLf & " ) AS [Prev Tot]"
        ' Inner joins keep only projects that have a donor, a branch, a report currency, a
        ' progettitermine row and at least one account whose group exists in gruppicoge; a project
        ' missing any of these does not appear.
        sql = sql & vbCrLf & " FROM  progetti "
        sql = sql & vbCrLf & " INNER JOIN  Finanziatore ON  progetti.idFinanziatore = Finanziatore.idFinanziatore  "
        sql = sql & vbCrLf & " INNER JOIN elencosedi ON progetti.IdSede = elencosedi.IdSede "
        sql = sql & vbCrLf & " INNER Join valute ON progetti.IdValutaReport = valute.Id "
        sql = sql & vbCrLf & " INNER Join progettitermine ON progetti.ID = progettitermine.ID "
        sql = sql & vbCrLf & " INNER JOIN     conti ON progetti.ID = conti.IdProgetto "
        sql = sql & vbCrLf & " INNER JOIN    gruppicoge ON conti.IdGruppoCoge = gruppicoge.IDGruppo"

        sql = sql & vbCrLf & " WHERE "

        ' Only projects with an ID above this fixed value are listed.
        sql = sql & vbCrLf & " (progetti.ID > 10000001)"
        If IsNt(Anno) = False Then
            ' Keeps projects whose extended end date falls in year Anno or later.
            sql = sql & vbCrLf & " " & " AND (YEAR(progetti.IdDateProroga) >= " & Anno & ")"
        End If


        If IsNt(C_Sede) = False Then
            ' C_Sede is written into the SQL as a plain number.
            sql = sql & vbCrLf & " " & " AND ( progetti.IdSede = " & C_Sede & ")"
        End If

        On Error GoTo L0
        ' If the insert fails, the handler reports the error and execution goes on with the yearly
        ' columns on an empty table.
        cn.Execute(sql)

        ' aggiugngo le colonne delle spese anno per anno
        ' da inzia anno scelto fino a quest'anno

        Dim x1 As Integer
        Dim z1 As Integer
        ' z1 counts the yearly columns added, two per year; it later widens the subtotal column
        ' list and the selected range.
        z1 = 0
        If IsNt(Anno) = False Then
            ' One pair of columns per year from Anno through the current year. If Anno is later
            ' than the current year the loop does not run and z1 stays 0.
            For x1 = Anno To Year(Today)

                ' Columns are added after the insert so their number can follow the year span. The
                ' SELECTs below name them explicitly, so where they sit in the table does not
                ' matter.
                sql = " ALTER TABLE ListaCheck" & NomePc & " ADD SpentEuro" & x1 & " Decimal(18,2) NULL"
                cn.Execute(sql)
                sql = " ALTER TABLE ListaCheck" & NomePc & " ADD  SpentCurr" & x1 & " Decimal(18,2) NULL"
                cn.Execute(sql)


                z1 = z1 + 2
                Dim DataAnno As Date
                ' DataAnno carries DataTemp's day and month into the current year, so the current
                ' year's column stops at the same point of the year: DataTemp 15 March 2023 with
                ' today in 2024 gives 15 March 2024. DateSerial rolls an invalid day forward, so
                ' 29 February becomes 1 March in a non-leap year.
                DataAnno = DateSerial(Year(Today), Month(DataTemp), Day(DataTemp))

                sql = "UPDATE ListaCheck" & NomePc & " SET SpentEuro" & x1 & " ="
                sql = sql & vbCrLf & " (SELECT SUM(eurodepositi - europrelievi) AS Spent"
                sql = sql & vbCrLf & "            FROM   partitadoppia AS P"
                sql = sql & vbCrLf & "            WHERE (IDConto = ListaCheck" & NomePc & ".IdConto) "
                ' Each yearly column sums only postings in calendar year x1 and excludes opening
                ' and closing transactions in the same way as the totals.
                sql = sql & vbCrLf & "            AND (Year(P.datatransazione) = " & x1 & ") "
                ' Earlier years are taken whole; only the current year is cut at DataAnno.
                If x1 = Year(Today) Then
                    sql = sql & vbCrLf & "                AND DataTransazione <" & MinoreStringaData(DataAnno)


                End If

                sql = sql & vbCrLf & "                AND (NOT EXISTS"
                sql = sql & vbCrLf & "                        (SELECT IDConto"
                sql = sql & vbCrLf & "                        FROM   partitadoppia AS B"
                sql = sql & vbCrLf & "                        WHERE (NumeroTransazione = P.NumeroTransazione) "
                sql = sql & vbCrLf & "                        AND (IdSede = P.IdSede) "
                sql = sql & vbCrLf & "                        AND "
                sql = sql & vbCrLf & "                        (IDConto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoChiusuraP()

                sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoApertura() & ")"
                sql = sql & vbCrLf & "                      ))"
                sql = sql & vbCrLf & " ) "



                ' The correlated subquery runs for each row of the work table, matching postings
                ' on that row's IdConto.
                cn.Execute(sql)

                ' Same yearly filter as the SpentEuro column, but summing reporting-currency
                ' amounts.
                sql = "UPDATE ListaCheck" & NomePc & " SET SpentCurr" & x1 & " ="
                sql = sql & vbCrLf & " (SELECT SUM(DareRendiconto - AvereRendiconto) AS Spent"
                sql = sql & vbCrLf & "            FROM   partitadoppia AS P"
                sql = sql & vbCrLf & "            WHERE (IDConto = ListaCheck" & NomePc & ".IdConto) "
                sql = sql & vbCrLf & "            AND (Year(P.datatransazione) = " & x1 & ") "


                If x1 = Year(Today) Then
                    sql = sql & vbCrLf & "                AND DataTransazione <" & MinoreStringaData(DataAnno)

                End If
                sql = sql & vbCrLf & "                AND (NOT EXISTS"
                sql = sql & vbCrLf & "                        (SELECT IDConto"
                sql = sql & vbCrLf & "                        FROM   partitadoppia AS B"
                sql = sql & vbCrLf & "                        WHERE (NumeroTransazione = P.NumeroTransazione) "
                sql = sql & vbCrLf & "                        AND (IdSede = P.IdSede) "
                sql = sql & vbCrLf & "                        AND "
                sql = sql & vbCrLf & "                        (IDConto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoChiusuraP()
                sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoApertura() & ")" ' apertura
                sql = sql & vbCrLf & "                      ))"
                sql = sql & vbCrLf & " ) "
                cn.Execute(sql)
            Next


        End If

        ' OverSpent is not in the INSERT list, so every row starts NULL and is first set to 0.
        sql = "UPDATE ListaCheck" & NomePc & " SET OverSpent =0 WHERE OverSpent IS NULL"
        cn.Execute(sql)

        ' Rows where euro spending exceeds the euro budget then get the negative difference: a
        ' budget of 10000 and spending of 10500 give -500. If either side is NULL the comparison
        ' is not true and the row keeps 0.
        sql = "UPDATE ListaCheck" & NomePc & " SET OverSpent =BudgetEuro-SpentEuro WHERE BudgetEuro-SpentEuro< 0"
        cn.Execute(sql)

        ' This TOP 1 query is used only to read field names for the heading row. Its column list
        ' and aliases must stay identical to the data query below, or the headings will not line
        ' up with the data.
        sql = " Select TOP 1 "

        sql = sql & vbCrLf & "           Sede as Branch"
        sql = sql & vbCrLf & "           ,Donor"
        sql = sql & vbCrLf & "           ,Progetto as Project"
        sql = sql & vbCrLf & "           ,DateStart as [Date Start]"
        sql = sql & vbCrLf & "           ,dateEnd as [Date End]"
        sql = sql & vbCrLf & "           ,Curr"
        sql = sql & vbCrLf & "           ,TassoBudget As [Tasso Budget]"
        sql = sql & vbCrLf & "           ,ContoReport AS [Conto Report]"
        sql = sql & vbCrLf & "           ,NomeConto"
        sql = sql & vbCrLf & "           ,Account"
        sql = sql & vbCrLf & "           ,BudgetItem as [Sub Account]"
        sql = sql & vbCrLf & "           ,Dettagli"
        sql = sql & vbCrLf & "           ,Budget"
        sql = sql & vbCrLf & "           ,BudgetEuro"
        sql = sql & vbCrLf & "           ,Spent"
        sql = sql & vbCrLf & "           ,SpentEuro"

        ' Each year adds its currency column and then its euro column, so the yearly pairs sit
        ' between SpentEuro and Prev.
        If IsNt(Anno) = False Then
            For x1 = Anno To Year(Today)

                sql = sql & vbCrLf & "           ,SpentCurr" & x1
                sql = sql & vbCrLf & "           ,SpentEuro" & x1

            Next
        End If
        sql = sql & vbCrLf & "           ,Prev"
        sql = sql & vbCrLf & "           ,PrevTot"


        sql = sql & vbCrLf & " from ListaCheck" & NomePc
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " Branch"
        sql = sql & vbCrLf & ", Project"
        sql = sql & vbCrLf & ",[Date Start]"
        sql = sql & vbCrLf & ",[Date End]"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", Account"

        ' GetExcel receives the path of ListProject.xlsx inside NomeFolderTemp, and the rest of
        ' the routine drives the workbook through MyXl.
        GetExcel(NomeFolderTemp & "\ListProject.xlsx")


        MyXl.Application.Visible = True

        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Headings are written only when the table has at least one row, because an empty
            ' recordset is at EOF straight away.
            If .EOF = False Then
                For i = 0 To .Fields.Count - 1
                    Col = i + 1
                    MyXl.Application.Cells(1, Col).Font.Bold = True
                    MyXl.Application.Cells(1, Col).Select()
                    MyXl.Application.Cells(1, Col).value = .Fields(i).Name
                Next i
            End If

            .Close()
        End With

        ' Same columns and order as the heading query, without TOP.
        sql = " Select  "

        sql = sql & vbCrLf & "           Sede as Branch"
        sql = sql & vbCrLf & "           ,Donor"
        sql = sql & vbCrLf & "           ,Progetto as Project"
        sql = sql & vbCrLf & "           ,DateStart as [Date Start]"
        sql = sql & vbCrLf & "           ,dateEnd as [Date End]"
        sql = sql & vbCrLf & "           ,Curr"
        sql = sql & vbCrLf & "           ,TassoBudget As [Tasso Budget]"
        sql = sql & vbCrLf & "           ,ContoReport AS [Conto Report]"
        sql = sql & vbCrLf & "           ,NomeConto"
        sql = sql & vbCrLf & "           ,Account"
        sql = sql & vbCrLf & "           ,BudgetItem as [Sub Account]"
        sql = sql & vbCrLf & "           ,Dettagli"
        sql = sql & vbCrLf & "           ,Budget"
        sql = sql & vbCrLf & "           ,BudgetEuro"
        sql = sql & vbCrLf & "           ,Spent"
        sql = sql & vbCrLf & "           ,SpentEuro"
        If IsNt(Anno) = False Then
            For x1 = Anno To Year(Today)
                sql = sql & vbCrLf & "           ,SpentCurr" & x1
                sql = sql & vbCrLf & "           ,SpentEuro" & x1

            Next
        End If
        sql = sql & vbCrLf & "           ,Prev"
        sql = sql & vbCrLf & "           ,PrevTot"


        sql = sql & vbCrLf & " from ListaCheck" & NomePc
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " Branch"
        sql = sql & vbCrLf & ", Project"
        sql = sql & vbCrLf & ",[Date Start]"
        sql = sql & vbCrLf & ",[Date End]"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", Account"
        ' Data starts at A2, directly below the headings in row 1.
        ExportRsetInXls("A2", sql)
        Dim Sommal() As Integer
        Sommal = {13, 14, 15, 16, 17, 18, 19, 20, 21, 22} 'imposta le colonne dove effettuare la somma
        ' Column layout: 1 Branch to 12 Dettagli, then 13 Budget, 14 BudgetEuro, 15 Spent, 16
        ' SpentEuro, then z1 yearly columns, with Prev and PrevTot at 17 + z1 and 18 + z1. ReDim
        ' to 5 + z1 gives 6 + z1 slots, and the loop refills them with 13 through 18 + z1,
        ' replacing the literal values. For example, Anno 2022 in 2024 gives z1 = 6 and columns 13
        ' to 24.
        ReDim Preserve Sommal(5 + z1)
        For x1 = 0 To UBound(Sommal)
            Sommal(x1) = 13 + x1
        Next
        MyXl.Application.Visible = True
        MyXl.Application.Cells(1, 1).select()
        ' Subtotals are added only when IsNt(N_RigheRset) is False.
        If IsNt(N_RigheRset) = False Then
            Dim irow As Integer
            irow = z1 / 2
            Stringa = "A:"
            ' The range runs from column A to Lettera(18 + z1), where 18 + z1 is the number of the
            ' last column, PrevTot.
            Stringa = "A:" & Lettera(18 + z1)
            MyXl.Application.Range(Stringa).Select()

            ' The first pass groups by column 1, Branch. It replaces any existing subtotals and
            ' puts sums of the Sommal columns below each group, which depends on the rows being
            ' sorted by Branch, as the ORDER BY ensures.
            MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=Sommal, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)

            MyXl.Application.Range(Stringa).Select()
            ' The second pass groups by column 3, Project, with Replace False, so the project
            ' subtotals nest inside the branch subtotals instead of removing them.
            MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=Sommal, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

        End If

        MyXl.Application.Visible = False

        Dim xNomeFile As String
        Dim stringaDaData As String
        ' The file name comes from DataTemp's text form with slashes turned into underscores, so
        ' it follows the machine's date format; for example 15/03/2023 gives
        ' ExportListOfProjects15_03_2023_Euro.
        stringaDaData = CStr(DataTemp)
        stringaDaData = Replace(stringaDaData, "/", "_")
        xNomeFile = "ExportListOfProjects" & stringaDaData & "_Euro"
        SalvaXls(xNomeFile)

        ' Exit Sub stops normal flow from falling into the handler.
        Exit Sub
L0:
        ' The handler shows the error and passes the failing SQL text to SalvaInTxtComando. Resume
        ' Next then continues with the statement after the one that failed, so one bad step does
        ' not stop the rest of the export.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
