' Builds a budget-versus-spending table for project accounts and exports it to an Excel workbook
' with branch and project subtotals. CreaVistaContiEBudgetCurr recreates the ListaCheck table
' whose name ends in the NomePc suffix and fills it with one INSERT…SELECT over projects and their
' accounts. When Anno is given, it also adds a pair of per-year spending columns for each year
' from Anno to the current year. It then reads the table back twice, first for the header names
' and then for the data rows. The module state sql, cn, rrcd1 and MyXl carries the statements,
' connection, recordset and workbook between steps, and sql is also what the error handler logs.
Imports Microsoft.Office.Interop.Excel

Partial Module FunzioniXlsBudget
    ''' <summary>
    ''' Anno, when given, filters projects by the year of IdDateProroga and sets the first year of
    ''' the per-year columns. DataTemp is the exclusive cut-off for every spending sum and also
    ''' names the saved file. C_sede, when given, limits the rows to one branch.
    ''' </summary>
    Public Sub CreaVistaContiEBudgetCurr(ByVal Anno As Integer, ByVal DataTemp As Date, ByVal C_sede As Double)
        Dim MIO1 As Long
        Dim MIO As Long
        Dim mc As Long
        Dim AnnoCiclo As Integer
        Dim nc As Integer
        Dim nNumeroColonne As Integer
        Dim DataEnd As Date
        Dim MyStringa As String
        Dim strTesto As String
        ' The DROP runs under Resume Next so that a missing table does not stop the rebuild. The
        ' NomePc suffix gives each workstation its own copy of the table.
        On Error Resume Next
        sql = "DROP TABLE  ListaCheck" & NomePc
        cn.Execute(sql)
        On Error GoTo errore
        ' OverSpent is created here but left out of the INSERT below, so it stays NULL until the
        ' UPDATE after the year loop sets it.
        sql = " CREATE TABLE ListaCheck" & NomePc
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "Id int NOT NULL IDENTITY (1,1) "
        sql = sql & vbCrLf & " , Sede nvarchar(50) NULL "
        sql = sql & vbCrLf & " , Donor nvarchar(20) NULL "
        sql = sql & vbCrLf & " , Progetto nvarchar(30) NULL "
        sql = sql & vbCrLf & " , DateStart smalldatetime NULL "
        sql = sql & vbCrLf & " , dateEnd smalldatetime NULL "
        sql = sql & vbCrLf & " , Curr nvarchar(5) NULL "
        sql = sql & vbCrLf & " , TassoBudget decimal(18,6) NULL "
        sql = sql & vbCrLf & " , ContoReport nvarchar(40) NULL "
        sql = sql & vbCrLf & " , NomeConto nvarchar(100) NULL "
        sql = sql & vbCrLf & " , Account nvarchar(20) NULL"
        sql = sql & vbCrLf & " , BudgetItem nvarchar(20) NULL "
        sql = sql & vbCrLf & " , Dettagli nvarchar(50) NULL "
        sql = sql & vbCrLf & " , IdConto int NULL "
        sql = sql & vbCrLf & " , Budget decimal(18,2) NULL "
        sql = sql & vbCrLf & " , Spent decimal(18,2) NULL "
        sql = sql & vbCrLf & " , BudgetEuro decimal(18,2) NULL "
        sql = sql & vbCrLf & " , SpentEuro decimal(18,2) NULL"
        sql = sql & vbCrLf & ", OverSpent decimal(18, 2) NULL"
        sql = sql & vbCrLf & " , Prev decimal(18,2) NULL"
        sql = sql & vbCrLf & " , PrevTot decimal(18,2) NULL"
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)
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
        sql = sql & vbCrLf & "           ,SpentEuro"
        sql = sql & vbCrLf & "           ,Prev "
        sql = sql & vbCrLf & "           ,PrevTot"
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

        ' Account keeps a prefix of BudgetItem whose length is the sum of both lengths plus one.
        ' For example, if Mastro_lungo returns 2 and Conto_lungo returns 3, Account holds the
        ' first 6 characters.
        MIO1 = Mastro_lungo()
        MIO = MIO1 + Conto_lungo() + 1
        mc = MIO

        sql = sql & vbCrLf & ", Left(gruppicoge.BudgetItem, " & mc & ") AS Account"
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem AS SubAccount"
        sql = sql & vbCrLf & ", gruppicoge.Dettagli AS Description"
        sql = sql & vbCrLf & ", Conti.idconto"
        sql = sql & vbCrLf & ", (conti.FirstBudget+ conti.Revisions) as Budget"
        ' Spent in report currency is the account's DareRendiconto minus AvereRendiconto strictly
        ' before DataTemp. An account with no matching rows gets NULL, not 0.
        sql = sql & vbCrLf & ", (SELECT SUM(DareRendiconto - AvereRendiconto) AS Spent"
        sql = sql & vbCrLf & "            FROM   partitadoppia AS P"
        sql = sql & vbCrLf & "            WHERE (IDConto = conti.IdConto) "
        sql = sql & vbCrLf & "                AND DataTransazione <" & MinoreStringaData(DataTemp)
        ' NOT EXISTS drops a whole transaction, identified by NumeroTransazione together with
        ' IdSede, as soon as any of its lines posts to either closing account or the opening
        ' account. Both that line and its counterpart lines therefore leave the sum.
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
        sql = sql & vbCrLf & " ) AS Spent"

        ' The budget is divided by TassoBudget to give the euro figure. A rate of 0 falls back to
        ' the unconverted budget instead of dividing by zero. For example, a budget of 12000 at
        ' rate 1.2 gives 10000, and at rate 0 it gives 12000.
        sql = sql & vbCrLf & ", Case when progettitermine.TassoBudget =0 then (conti.FirstBudget+ conti.Revisions) else (conti.FirstBudget+ conti.Revisions)/progettitermine.TassoBudget END as BudgetEuro"

        ' SpentEuro sums the stored eurodepositi minus europrelievi under the same date and
        ' transaction filters. It is not Spent converted through TassoBudget.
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
        'PREVISIONE ANNO
        sql = sql & vbCrLf & ", (SELECT SUM(Mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12) AS Spent"
        sql = sql & vbCrLf & "            FROM   PrevisionaleAnno AS P2"
        sql = sql & vbCrLf & "            WHERE (IDConto = conti.IdConto) "
        sql = sql & vbCrLf & "                AND Anno =" & Year(DataTemp)
        sql = sql & vbCrLf & " ) AS [Prev Curr]"
        'PREVISIONE TOTALE
        sql = sql & vbCrLf & ", (SELECT SUM(Mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12) AS Spent"
        sql = sql & vbCrLf & "            FROM   PrevisionaleAnno AS P1"
        sql = sql & vbCrLf & "            WHERE (IDConto = conti.IdConto) "
        sql = sql & vbCrLf & " ) AS [Prev Tot]"

        sql = sql & vbCrLf & " FROM  progetti "
        sql = sql & vbCrLf & " INNER JOIN  Finanziatore ON  progetti.idFinanziatore = Finanziatore.idFinanziatore  "
        sql = sql & vbCrLf & " INNER JOIN elencosedi ON progetti.IdSede = elencosedi.IdSede "
        sql = sql & vbCrLf & " INNER Join valute ON progetti.IdValutaReport = valute.Id "
        sql = sql & vbCrLf & " INNER Join progettitermine ON progetti.ID = progettitermine.ID "
        sql = sql & vbCrLf & " INNER JOIN     conti ON progetti.ID = conti.IdProgetto "
        sql = sql & vbCrLf & " INNER JOIN    gruppicoge ON conti.IdGruppoCoge = gruppicoge.IDGruppo"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (progetti.ID > 10000001)" '  non faccio entrare il rendiconto 0
        ' When Anno is given, only projects whose IdDateProroga falls in Anno or a later year are
        ' kept.
        If Not IsNt(Anno) Then
            sql = sql & vbCrLf & "  AND (YEAR(progetti.IdDateProroga) >= " & Anno & ")"
        End If
        If Not IsNt(C_sede) Then
            sql = sql & vbCrLf & "  AND ( progetti.IdSede = " & C_sede & ")"
        End If
        On Error GoTo errore
        cn.Execute(sql)
        ' nc counts the columns the loop adds, two per year, and later sizes NumeroColonne and the
        ' subtotal range. For example, with Anno two years before the current year the loop runs
        ' three times, nc ends at 6, and the sheet has 24 columns.
        nc = 0
        If Not IsNt(Anno) Then
            For AnnoCiclo = Anno To Year(Today)
                ' Under the errore handler a failing ALTER is logged and execution resumes at the
                ' next statement, so the UPDATE still runs.
                sql = " ALTER TABLE ListaCheck" & NomePc & " ADD SpentEuro" & AnnoCiclo & " Decimal(18,2) NULL"
                cn.Execute(sql)
                sql = " ALTER TABLE ListaCheck" & NomePc & " ADD  SpentCurr" & AnnoCiclo & " Decimal(18,2) NULL"
                cn.Execute(sql)
                nc = nc + 2
                ' DataEnd is the current year combined with the month and day of DataTemp.
                ' DateSerial rolls an invalid day forward, so 29 February in a non-leap year
                ' becomes 1 March.
                DataEnd = DateSerial(Year(Today), Month(DataTemp), Day(DataTemp))
                sql = "UPDATE ListaCheck" & NomePc & " SET SpentEuro" & AnnoCiclo & " ="
                sql = sql & vbCrLf & " (SELECT SUM(eurodepositi - europrelievi) AS Spent"
                sql = sql & vbCrLf & "            FROM   partitadoppia AS P"
                sql = sql & vbCrLf & "            WHERE (IDConto = ListaCheck" & NomePc & ".IdConto) "
                sql = sql & vbCrLf & "            AND (Year(P.datatransazione) = " & AnnoCiclo & ") "
                sql = sql & vbCrLf & "                AND DataTransazione <" & MinoreStringaData(DataTemp)
                ' The DataTemp cut applies on every pass. The DataEnd cut is added only in the
                ' current-year pass. A year after the year of DataTemp matches no rows, so its
                ' column stays NULL.
                If AnnoCiclo = Year(Today) Then
                    sql = sql & vbCrLf & "                AND DataTransazione <" & MinoreStringaData(DataEnd)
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
                cn.Execute(sql)
                sql = "UPDATE ListaCheck" & NomePc & " SET SpentCurr" & AnnoCiclo & " ="
                sql = sql & vbCrLf & " (SELECT SUM(DareRendiconto - AvereRendiconto) AS Spent"
                sql = sql & vbCrLf & "            FROM   partitadoppia AS P"
                sql = sql & vbCrLf & "            WHERE (IDConto = ListaCheck" & NomePc & ".IdConto) "
                ' The currency yearly figure is bounded by the calendar year and DataTemp, plus the
                ' DataEnd cut in the current year.
                sql = sql & vbCrLf & "            AND (Year(P.datatransazione) = " & AnnoCiclo & ") "
                sql = sql & vbCrLf & "                AND DataTransazione <" & MinoreStringaData(DataTemp)
                If AnnoCiclo = Year(Today) Then
                    sql = sql & vbCrLf & "                AND DataTransazione <" & MinoreStringaData(DataEnd)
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
                cn.Execute(sql)
            Next
        End If

        ' The INSERT never fills OverSpent, so this sets it to 0 on every row. The column is not
        ' selected into the sheet.
        sql = "UPDATE ListaCheck" & NomePc & " SET OverSpent =0 where OverSpent IS NULL"
        cn.Execute(sql)


        ' This TOP 1 query is used only for its column names. Row 1 labels come from these
        ' aliases, such as [Tasso Budget], while the values come from the second query. If the
        ' table is empty, EOF is true and row 1 stays blank.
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
        sql = sql & vbCrLf & "           ,Spent"
        sql = sql & vbCrLf & "           ,BudgetEuro"
        sql = sql & vbCrLf & "           ,SpentEuro"
        If Not IsNt(Anno) Then
            For AnnoCiclo = Anno To Year(Today)
                sql = sql & vbCrLf & "           ,SpentCurr" & AnnoCiclo
                sql = sql & vbCrLf & "           ,SpentEuro" & AnnoCiclo
            Next
        End If
        sql = sql & vbCrLf & ",Prev "
        sql = sql & vbCrLf & ",PrevTot"
        sql = sql & vbCrLf & " from ListaCheck" & NomePc
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " Branch"
        sql = sql & vbCrLf & ", Project"
        sql = sql & vbCrLf & ",[Date Start]"
        sql = sql & vbCrLf & ",[Date End]"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", Account"
        '
        GetExcel(NomeFolderTemp & "\ListProject.xlsx")
        MyXl.Application.Visible = True

        ' The recordset is closed right after the header loop, so rrcd1 can be reused by later
        ' steps.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            For i = 0 To rrcd1.Fields.Count - 1
                Col = i + 1
                MyXl.Application.Cells(1, Col).Font.Bold = True
                MyXl.Application.Cells(1, Col).Select()
                MyXl.Application.Cells(1, Col).value = rrcd1.Fields(i).name
            Next
        End If
        rrcd1.Close()


        ' The values are written from this query while the headers come from the one above, so
        ' both must list the same columns in the same order. Sorting by Branch and then Project
        ' keeps each group contiguous, which the subtotals rely on.
        sql = " Select  "
        sql = sql & vbCrLf & "           Sede as Branch"
        sql = sql & vbCrLf & "           ,Donor"
        sql = sql & vbCrLf & "           ,Progetto as Project"
        sql = sql & vbCrLf & "           ,DateStart as [Date Start]"
        sql = sql & vbCrLf & "           ,dateEnd as [Date End]"
        sql = sql & vbCrLf & "           ,Curr"
        sql = sql & vbCrLf & "           ,TassoBudget"
        sql = sql & vbCrLf & "           ,ContoReport"
        sql = sql & vbCrLf & "           ,NomeConto"
        sql = sql & vbCrLf & "           ,Account"
        sql = sql & vbCrLf & "           ,BudgetItem as [Sub Account]"
        sql = sql & vbCrLf & "           ,Dettagli"
        sql = sql & vbCrLf & "           ,Budget"
        sql = sql & vbCrLf & "           ,Spent"
        sql = sql & vbCrLf & "           ,BudgetEuro"
        sql = sql & vbCrLf & "           ,SpentEuro"
        If Not IsNt(Anno) Then
            For AnnoCiclo = Anno To Year(Today)
                sql = sql & vbCrLf & "           ,SpentCurr" & AnnoCiclo
                sql = sql & vbCrLf & "           ,SpentEuro" & AnnoCiclo

            Next
        End If
        sql = sql & vbCrLf & ",Prev "
        sql = sql & vbCrLf & ",PrevTot"
        sql = sql & vbCrLf & " from ListaCheck" & NomePc
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " Branch"
        sql = sql & vbCrLf & ", Project"
        sql = sql & vbCrLf & ",[Date Start]"
        sql = sql & vbCrLf & ",[Date End]"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", Account"
        sql = sql & vbCrLf & ", BudgetItem"
        '

        ExportRsetInXls("A2", sql)
        ' These are sheet columns 13 to 18 + nc. With the select order above, Budget is column
        ' 13. Adding, removing or moving a selected column changes which values these positions
        ' total.
        Dim NumeroColonne(5 + nc) As Integer
        ' The array has 6 + nc entries, from 13 to 18 + nc. This covers Budget, Spent, BudgetEuro,
        ' SpentEuro, every per-year pair, Prev and PrevTot, and leaves TassoBudget untotalled.
        For k As Integer = 0 To 5 + nc
            NumeroColonne(k) = 13 + k
        Next


        MyXl.Application.Visible = True
        MyXl.Application.Cells(1, 1).select()

        ' Subtotals are added only when IsNt(N_RigheRset) is false.
        If Not IsNt(N_RigheRset) Then
            nNumeroColonne = nc / 2
            ' With nc = 6 the range is A through Lettera(24), which matches the 24 exported
            ' columns.
            Stringa = "A:"
            ' The subtotal range runs from A to the last exported column.
            Stringa = Stringa & Lettera(18 + nc)
            MyXl.Application.Range(Stringa).Select()

            ' Excel's Subtotal treats the first row of the selection as headers, so the header row
            ' must already be written. Replace:=True clears any earlier subtotals and adds a sum
            ' for each Branch block in column 1.
            MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=XlConsolidationFunction.xlSum, TotalList:=NumeroColonne, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Range(Stringa).Select()
            ' Replace:=False keeps the Branch totals and nests a Project total, on column 3,
            ' inside each branch. This gives two outline levels.
            MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=XlConsolidationFunction.xlSum, TotalList:=NumeroColonne, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

        End If

        MyXl.Application.Visible = False
        ' Assigning the Date to a String uses the current short-date format. Replacing the slashes
        ' keeps the text usable in a file name, so d/m/y becomes d_m_y.
        strTesto = DataTemp
        strTesto = Replace(strTesto, "/", "_")
        MyStringa = "ExportListOfProjectsInCurrencyBdg" & strTesto

        ' Excel is hidden before saving and stays hidden, since the routine ends right after this
        ' call.
        SalvaXls(MyStringa)

        Exit Sub
' The handler shows the error, writes the failing statement through SalvaInTxtComando and then
' resumes at the statement after the failure. Later steps therefore run on whatever table and
' sheet state exists at that point.
errore:
        MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Module
