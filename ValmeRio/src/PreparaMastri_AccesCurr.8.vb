' Builds a multi-sheet Excel bookkeeping report in one button handler: ledger detail by
' sub-account, sub-account balances, debtor and creditor detail and balances, and a journal
' ordered by project, then saves the workbook under a name built from the end date. Each section
' writes a heading block on its template sheet, builds a SQL statement from the same filter pieces
' (date range, Escluso, branch or state choice, Check7, Check3), exports the result at A5 through
' ExportRsetInXls and nests Excel subtotals over the exported range. The sub-account detail and
' the journal are first stored as database views whose names end in NomePc. When the detail is
' large it is spread over copied sheets in chunks found with TOP (60000) queries and cut only
' where BudgetItem changes. Errors jump to L1, which shows the message, saves the failing SQL text
' and resumes at the next statement.
Imports ADODB

Partial Class PreparaMastri_AccesCurr
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Nothing is built unless IsNt clears both the opening date and the end date; this line
        ' and the next together gate all three date boxes.
        If IsNt(DataInizio0.Text) Or IsNt(DataFine.Text) Then Exit Sub
        If IsNt(DataInizio1.Text) Or IsNt(DataFine.Text) Then Exit Sub
        ' Carica_Date_Bilancio runs before the date fields are assigned, and it runs again at the
        ' start of the debtor and creditor section.
        Carica_Date_Bilancio()
        ' DateSerial rebuilds each date from its year, month and day parts, so any time part in
        ' the text is dropped. These fields are assigned before the SQL helpers run; the queries
        ' in this method put the text boxes into the SQL through StringaData instead.
        DataComodo = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio0.Text))
        DateStart = DateSerial(Year(DataInizio1.Text), Month(DataInizio1.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio1.Text))

        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text))

        ' The workbook opens from the template in NomeFolderTemp; every sheet this method fills
        ' (SubAccounts, Bal SubAccounts, Deb-Creditors, Bal Deb-Creditors, Journal) is expected to
        ' be in it already.
        GetExcel(NomeFolderTemp & "\Mastri2018Curr.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("SubAccounts")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        ' The heading block sits above the export: row 1 holds the period, row 2 holds branch
        ' (column 1), project (column 2) and field site (column 5), and row 3 holds the currency.
        ' Row 4 is left for the exported column titles.
        MyXl.Application.Cells(1, 1).Font.Bold = True
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio1.Text & " And " & DataFine.Text
        If Not IsNt(Id_Progetto) Then
            ' CaricaValore is called with a table, a display column, a key column and the selected
            ' id; the same four lookups are repeated on every sheet.
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 1).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not IsNt(C_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If
        '///PARTITE 
        On Error Resume Next
        ' Errors are ignored only for this DROP, so a view that does not exist yet does not reach
        ' L1. The NomePc suffix gives each NomePc value its own view, so two runs with different
        ' values do not replace each other's view.
        sql = "Drop view EstraiMastri" & NomePc
        cn.Execute(sql)
        On Error GoTo L1
        ' This first definition of the view is used only to count rows with ContaRigheExp; the
        ' view is dropped and defined again further down before any data is exported.
        sql = "CREATE view EstraiMastri" & NomePc & " AS ("
        sql = sql & vbCrLf & " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        ' In VB + binds tighter than &, so the three numbers are added before being concatenated:
        ' lengths of 2 and 3 give Left(BudgetItem, 6), and BLine holds the first six characters of
        ' the item code.
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As BLine"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
        sql = sql & vbCrLf & ",  P.DataTransazione "
        sql = sql & vbCrLf & ",  P.DataFattura"
        sql = sql & vbCrLf & ",  P.DataReport "
        ' Char(8) pads the number to eight characters before a space and the branch city are
        ' appended, so transaction 42 reads as "42" plus six spaces, a space and the city. Under
        ' SQL Server's default settings a missing city makes the whole value NULL.
        sql = sql & vbCrLf & ",  Cast(P.NumeroTransazione AS Char(8)) +' ' + elencosedi.Città As NumeroTransazione"
        sql = sql & vbCrLf & ",  P.Description "
        sql = sql & vbCrLf & ",  P.Ref_Nr "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  P.ImportoDepositi"
        sql = sql & vbCrLf & ",  P.ImportoPrelievi"
        sql = sql & vbCrLf & ",  P.DareBLoco"
        sql = sql & vbCrLf & ",  P.AvereBLoco "
        ' AmountEuro is debit minus credit for each row: 150 debit and 40 credit give 110.
        sql = sql & vbCrLf & ",  (P.DareBLoco-P.AvereBLoco) As AmountEuro "
        sql = sql & vbCrLf & ",  P.IsoValuta"
        sql = sql & vbCrLf & ",  P.DareRendiconto"
        sql = sql & vbCrLf & ",  P.AvereRendiconto "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & ",  Conti.ContoReport"
        sql = sql & vbCrLf & ",  Conti.NomeConto "
        sql = sql & vbCrLf & ",  P.Badge "
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città as SedeAmministrativa"
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf & ",  P.idTransazione"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge INNER JOIN "
        sql = sql & vbCrLf & " Partitadoppia AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        sql = sql & vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        sql = sql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        sql = sql & vbCrLf & " INNER JOIN valute ON P.IDvaluta = valute.id "
        sql = sql & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        sql = sql & vbCrLf & " LEFT JOIN Contatti ON P.IDContatto =Contatti.IDContatto "
        sql = sql & vbCrLf & " WHERE "
        ' BETWEEN includes both ends, so macro groups 1 through 6 are kept; the transaction date
        ' range below includes both the first and the last day too.
        sql = sql & vbCrLf & " (gruppicoge.idmacro between 1 and 6)   "
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & " (P.DataTransazione Between " & StringaData(DataInizio1.Text) & " And " & StringaData(DataFine.Text) & ")"
        ' With Escluso set, only rows flagged loco=1 are kept; the same flag also changes how the
        ' branch filter is built below.
        If Escluso Then
            sql = sql & vbCrLf & " and (P.loco=1)"
        End If
        ' A selected branch takes priority over a selected state. Check7 ties rows to the
        ' administrative branch only; Escluso accepts either rows whose competence branch matches
        ' and whose administrative branch is not 1, or rows administered by the branch; otherwise
        ' only the competence branch is tested.
        If Not IsNt(Id_sede) Then
            If Check7.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & Id_sede
                sql = sql & vbCrLf & "   )"
            ElseIf Escluso Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & Id_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & Id_sede
                sql = sql & vbCrLf & "   )"
            End If
        ElseIf Not IsNt(Id_Stato) Then
            If Not Check7.CheckState = CheckState.Checked And Not Escluso Then
                If Not IsNt(Id_Stato) Then
                    StringaUtile = SediBilAmm("P", Id_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(Id_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", Id_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            End If
        End If
        ' Check3 checked keeps only the rows of transactions (same number and same branch) that
        ' contain a posting on the opening account. Unchecked, it drops every row of a transaction
        ' that posts to either closing account, so closing entries do not appear in the detail.
        If Check3.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If


        ' This closes the bracket opened after "AS (" in the CREATE VIEW text.
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' MastroIn, MastroFin and MastroInNext are the paging state of the split loop. MastroIn
        ' being empty marks the first pass, and FoglioNr numbers the copied sheets from 1.
        MastroIn = ""
        MastroFin = ""
        MastroInNext = ""
        FoglioNr = 1
        ' Nr is never changed inside the loop below, so once Nr is above 60000 the loop ends only
        ' through the GoTo to EndOfPartite, and the single-sheet export after the loop runs only
        ' when Nr is 60000 or less.
        Nr = ContaRigheExp()
        On Error Resume Next
        sql = "Drop view EstraiMastri" & NomePc
        cn.Execute(sql)
        On Error GoTo L1
        sql = "CREATE view EstraiMastri" & NomePc & " AS ("
        ' The view is defined again from the text F_StrMastriXlsCurr returns; the paging queries
        ' and exports below read this new definition, while Nr came from the first one.
        sql = sql & F_StrMastriXlsCurr()
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' Each pass chooses a BudgetItem range, copies the SubAccounts template to a new sheet and
        ' exports that range into it with subtotals.
        While Nr > 60000
            If IsNt(MastroIn) Then
                ' On the first pass the first 60000 rows in BudgetItem order are read: the first
                ' item becomes MastroIn and the item on the last row read becomes MastroInNext,
                ' which opens the next sheet.
                sql = "select TOP (60000) BudgetItem from "
                sql = sql & vbCrLf & " EstraiMastri" & NomePc
                sql = sql & vbCrLf & " ORDER BY"
                sql = sql & vbCrLf & "   BudgetItem"
                ' A keyset cursor is opened so that MoveLast and RecordCount work on the
                ' recordset; a forward-only cursor would not allow them.
                rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd10.EOF Then
                    MastroIn = rrcd10.Fields("BudgetItem").Value
                    rrcd10.MoveLast()
                    MastroInNext = rrcd10.Fields("BudgetItem").Value
                End If
                rrcd10.Close()
                sql = "select TOP (60000) BudgetItem from"
                sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                sql = sql & vbCrLf & " where "
                ' Doubling single quotes keeps a code that contains a quote from ending the SQL
                ' literal early. The largest item strictly below MastroInNext becomes MastroFin,
                ' so every row of the item where the 60000-row limit fell moves whole to the next
                ' sheet: if row 60000 is item 2010 and the item just before it is 2009, this sheet
                ' ends at 2009.
                sql = sql & vbCrLf & " BudgetItem < '" & Replace(MastroInNext, "'", "''") & "'"
                sql = sql & vbCrLf & " ORDER BY"
                sql = sql & vbCrLf & "   BudgetItem"
                rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd10.EOF Then
                    rrcd10.MoveLast()
                    MastroFin = rrcd10.Fields("BudgetItem").Value
                End If
                rrcd10.Close()
            Else
                ' Later passes start just after the previous MastroFin and, as on the first pass,
                ' read up to 60000 rows to find the new MastroIn and MastroInNext.
                sql = "select TOP (60000) BudgetItem from "
                sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " BudgetItem > '" & Replace(MastroFin, "'", "''") & "'"
                sql = sql & vbCrLf & " ORDER BY"
                sql = sql & vbCrLf & "  BudgetItem"
                rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd10.EOF Then
                    MastroIn = rrcd10.Fields("BudgetItem").Value
                    rrcd10.MoveLast()
                    MastroInNext = rrcd10.Fields("BudgetItem").Value
                    ' Fewer than 60000 rows left means everything remaining fits on this sheet, so
                    ' MastroFin takes MastroEnd; that value also ends the loop at the check after
                    ' the export.
                    If rrcd10.RecordCount < 60000 Then MastroFin = MastroEnd
                End If
                rrcd10.Close()
                If MastroFin <> MastroEnd Then
                    ' This query has no TOP and no lower bound, so it runs over every item below
                    ' MastroInNext; after ordering, the last row still gives the largest item just
                    ' below the cut.
                    sql = "select  BudgetItem from "

                    sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " BudgetItem < '" & Replace(MastroInNext, "'", "''") & "'"
                    sql = sql & vbCrLf & " ORDER BY"
                    sql = sql & vbCrLf & "   BudgetItem"
                    rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd10.EOF Then
                        rrcd10.MoveLast()
                        MastroFin = rrcd10.Fields("BudgetItem").Value

                    End If
                    rrcd10.Close()
                End If
            End If


            MyXl.Application.Sheets("SubAccounts").Select()
            ' A copy placed after sheet 3+FoglioNr becomes sheet 4+FoglioNr: the first copy goes
            ' after sheet 4, becomes sheet 5 and is named "SubAccounts  1" (two spaces), the
            ' second becomes sheet 6, and so on.
            MyXl.Application.Sheets("SubAccounts").Copy(After:=MyXl.Application.Sheets(4 + FoglioNr - 1))
            MyXl.Application.Sheets(5).Select()
            Stringa = "SubAccounts  " & FoglioNr
            MyXl.Application.Sheets(4 + FoglioNr).Name = Stringa
            FocusSheet(Stringa)
            '///PARTITE 
            sql = "select  * from "
            sql = sql & vbCrLf & "  EstraiMastri" & NomePc
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " BudgetItem between '" & Replace(MastroIn, "'", "''") & "'"
            ' MastroFin can be below MastroIn when a single BudgetItem fills all of the 60000
            ' rows: the strictly-lower query then returns nothing and MastroFin stays empty or
            ' old. Setting it to MastroIn makes this sheet hold that one item alone, complete,
            ' because the BETWEEN query has no row limit.
            If MastroFin < MastroIn Then
                MastroFin = MastroIn
            End If
            sql = sql & vbCrLf & " AND '" & Replace(MastroFin, "'", "''") & "'"
            sql = sql & vbCrLf & " ORDER BY"
            sql = sql & vbCrLf & " Category"
            sql = sql & vbCrLf & ",  BudgetItem"
            sql = sql & vbCrLf & ",  DataTransazione "
            sql = sql & vbCrLf & ",  NumeroTransazione"
            ' The export starts at A5 so that row 4 holds the column titles; the subtotal range
            ' below starts at row 4 for that reason.
            ExportRsetInXls("A5", sql)
            ' Row 4 plus N_RigheRset data rows ends at row N+4: 100 rows give A4:AJ104.
            Stringa = "A4:AJ" & N_RigheRset + 4
            MyXl.Application.Visible = True
            MyXl.Application.Cells(2, 1).select()
            ' No subtotals are added when IsNt rejects the row count.
            If Not IsNt(N_RigheRset) Then
                MyXl.Application.Range(Stringa).Select()
                ' These are the columns that get summed; columns 19 and 23 in that span are
                ' skipped.
                Dim w As Integer() = {14, 15, 16, 17, 18, 20, 21, 22, 24, 25}
                ' Subtotal acts each time the value in its GroupBy column changes, and
                ' Replace:=False stacks each level on the ones already there. A sheet with one
                ' BudgetItem gets only the column 6 level, since the two outer levels would repeat
                ' the same totals.
                If MastroFin <> MastroIn Then
                    MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=w, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
                    MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=w, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

                End If
                MyXl.Application.Selection.Subtotal(GroupBy:=6, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=w, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

            End If
            ' FoglioNr moves the next copy one position further. MastroIn is set here, but later
            ' passes take it again from the first item after MastroFin.
            FoglioNr += 1
            MastroIn = MastroInNext


            ' The loop is left here once MastroFin has reached MastroEnd, skipping the
            ' single-sheet export that follows the loop.
            If MastroEnd = MastroFin Then
                GoTo EndOfPartite
            End If
        End While

        '///PARTITE 
        sql = "select * from EstraiMastri" & NomePc
        ' When Nr is 60000 or less the whole view goes to the SubAccounts template sheet itself.
        ' Sorting by Category, then BudgetItem, keeps each subtotal group in consecutive rows,
        ' because Subtotal starts a new group at every change of value.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " Category"
        sql = sql & vbCrLf & ",  BudgetItem"
        sql = sql & vbCrLf & ",  DataTransazione "
        sql = sql & vbCrLf & ",  NumeroTransazione"
        ExportRsetInXls("A5", sql)
        Stringa = "A4:AJ" & N_RigheRset + 4
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If Not IsNt(N_RigheRset) Then
            MyXl.Application.Range(Stringa).Select()
            Dim ScriviDaColonna As Integer() = {14, 15, 16, 17, 18, 20, 21, 22, 24, 25}
            ' Three nested levels are added here: column 1, then column 3 inside it, then column 6
            ' inside that, summing the same ten columns as on the split sheets.
            MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=ScriviDaColonna, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=ScriviDaColonna, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=6, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=ScriviDaColonna, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
        End If
EndOfPartite:
        MyXl.Application.Visible = False
        MyXl.Application.Visible = False


        '/////////////////////////************************************************************************
        '/////////////////////////
        '/////////////////////////Bal Accounts
        '/////////////////////////
        '/////////////////////////************************************************************************
        DataComodo = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio0.Text))
        ' The balance sheets take DateStart from DataInizio0, whereas the detail sheets took it
        ' from DataInizio1.
        DateStart = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio0.Text))
        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text))

        MyXl.Application.Visible = True
        FocusSheet("Bal SubAccounts")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Visible = False
        ' The heading shows DataInizio0, while the transaction range in this query is DataInizio1
        ' to DataFine.
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio0.Text & " And " & DataFine.Text
        MyXl.Application.Cells(1, 1).Font.Bold = True
        If Not IsNt(Id_Progetto) Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 1).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not IsNt(C_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If
        verofalso = False
        ' This query is not stored as a view; it goes straight to ExportRsetInXls. It sums the
        ' rows for each account, currency, project, funder, competence branch and administrative
        ' branch.
        sql = " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As BLine"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        ' Both currency amounts and local amounts are summed; Balance is the sum of debit minus
        ' credit for each group, e.g. rows of +110 and -30 give 80.
        sql = sql & vbCrLf & ",  Sum(P.ImportoDepositi) As DareVal "
        sql = sql & vbCrLf & ",  Sum(P.ImportoPrelievi) as AvereVal"
        sql = sql & vbCrLf & ",  Sum(P.DareBLoco) As DareEuro"
        sql = sql & vbCrLf & ",  Sum(P.AvereBLoco) AS AvereEuro "
        sql = sql & vbCrLf & ",  Sum(P.DareBLoco-AvereBLoco) As Balance "
        sql = sql & vbCrLf & ",  P.IsoValuta"
        sql = sql & vbCrLf & ",  Sum(P.DareRendiconto) As DareRendiconto"
        sql = sql & vbCrLf & ",  Sum(P.AvereRendiconto) as AvereRendiconto "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città as SedeAmministrativa"
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge INNER JOIN "
        sql = sql & vbCrLf & " Partitadoppia AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        sql = sql & vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        sql = sql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        sql = sql & vbCrLf & " INNER JOIN valute ON P.IDvaluta = valute.id "
        sql = sql & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        sql = sql & vbCrLf & " LEFT JOIN Contatti ON P.IDContatto =Contatti.IDContatto "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (gruppicoge.idmacro between 1 and 6)   "
        ' NULL > 0 is unknown and NOT of unknown is still unknown, so the IS NULL branch is needed
        ' to keep rows with no contact; together the two tests leave out every row tied to a
        ' contact.
        sql = sql & vbCrLf & "  and  (NOT (P.IdContatto > 0) OR (P.IdContatto is NULL))"
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & " (P.DataTransazione Between " & StringaData(DataInizio1.Text) & " And " & StringaData(DataFine.Text) & ")"


        If Escluso Then
            sql = sql & vbCrLf & " and (P.loco=1)"
        End If
        If Not IsNt(Id_sede) Then
            If Check7.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & Id_sede
                sql = sql & vbCrLf & "   )"
            ElseIf Escluso Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & Id_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & Id_sede
                sql = sql & vbCrLf & "   )"
            End If
        ElseIf Not IsNt(Id_Stato) Then
            If Not Check7.CheckState = CheckState.Checked And Not Escluso Then
                If Not IsNt(Id_Stato) Then
                    StringaUtile = SediBilAmm("P", Id_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(Id_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", Id_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            End If
        End If
        If Check3.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If
        ' Every column that is selected and not summed is in this GROUP BY, including the BLine
        ' expression written out again, as SQL Server requires.
        sql = sql & vbCrLf & "GROUP BY"
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città "
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf & ",  P.IsoValuta"
        ' Groups that net to zero are dropped, so only balances that stay open are listed.
        sql = sql & vbCrLf & " HAVING NOT  Sum(DareBLoco-AvereBLoco)=0 "
        ' Category comes first and BudgetItem before its BLine prefix, so groups for columns 1 and
        ' 3 run in consecutive rows for the subtotals below.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città "
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"

        ExportRsetInXls("A5", sql)
        ' Column P is the sixteenth column. It covers up to the project title; the funder, branch,
        ' administrative branch and group id columns to its right are exported but left outside
        ' the subtotal range.
        Stringa = "A4:P" & N_RigheRset + 4
        '/////*******************************
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If Not IsNt(N_RigheRset) Then
            MyXl.Application.Range(Stringa).Select()
            ' In this export these are local debit, local credit, Balance and the two
            ' report-currency sums; the currency sums in columns 8 and 9 are not in the list.
            Dim w As Integer() = {10, 11, 12, 14, 15}
            ' The groups are column 1 (Category), column 3 (BLine) and column 6 (Dettagli), nested
            ' in that order.
            MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=w, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=w, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=6, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=w, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
        End If


        MyXl.Application.Visible = False
        TblInput = ""

        '***************************Chiude First table
        '***************************Apre Second
        '***************************************************
        Carica_Date_Bilancio()

        DataComodo = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio0.Text))
        DateStart = DateSerial(Year(DataInizio1.Text), Month(DataInizio1.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio1.Text))
        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text))

        ' AppStarting shows the busy-in-background pointer for the rest of the run; nothing in
        ' this method puts it back.
        Me.Cursor = Cursors.AppStarting
        TblInput = ""

        ' The type is set to 0 when IsNt rejects it; the "Kind" heading on the balance sheet below
        ' tests it with IsNt again.
        If IsNt(C_TipoAnagrafe) Then C_TipoAnagrafe = 0
        MyXl.Application.Visible = True
        FocusSheet("Deb-Creditors")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Cells(1, 1).Font.Bold = True
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio1.Text & " And " & DataFine.Text
        If Not IsNt(Id_Progetto) Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 1).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not IsNt(C_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If
        verofalso = False
        ' From here until the On Error GoTo L1 inside the subtotal block, errors are ignored: a
        ' failing export goes on without a message and without the SQL being saved.
        On Error Resume Next
        sql = " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As BLine"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  contatti.Badge "
        sql = sql & vbCrLf & ",  contatti.nomesocietà "
        sql = sql & vbCrLf & ",  P.DataTransazione "
        sql = sql & vbCrLf & ",  P.DataFattura"
        sql = sql & vbCrLf & ",  P.DataReport "
        ' Same padded transaction number followed by the branch city as in the sub-account view.
        sql = sql & vbCrLf & ",  Cast(P.NumeroTransazione AS Char(8)) +' ' + elencosedi.Città As NumeroTransazione"
        sql = sql & vbCrLf & ",  P.Description "
        sql = sql & vbCrLf & ",  P.Ref_Nr "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  P.ImportoDepositi"
        sql = sql & vbCrLf & ",  P.ImportoPrelievi"
        sql = sql & vbCrLf & ",  P.DareBLoco"
        sql = sql & vbCrLf & ",  P.AvereBLoco "
        sql = sql & vbCrLf & ",  (P.DareBLoco-P.AvereBLoco) As AmountEuro "
        sql = sql & vbCrLf & ",  P.IsoValuta"
        sql = sql & vbCrLf & ",  P.DareRendiconto"
        sql = sql & vbCrLf & ",  P.AvereRendiconto "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & ",  Conti.ContoReport"
        sql = sql & vbCrLf & ",  Conti.NomeConto "
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città as SedeAmministrativa"
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge INNER JOIN "
        sql = sql & vbCrLf & " Partitadoppia AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        sql = sql & vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        sql = sql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        sql = sql & vbCrLf & " INNER JOIN valute ON P.IDvaluta = valute.id "
        sql = sql & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        sql = sql & vbCrLf & " LEFT JOIN Contatti ON P.IDContatto =Contatti.IDContatto "
        sql = sql & vbCrLf & " WHERE "
        ' Only rows tied to a contact are taken, and this query has no idmacro range, unlike the
        ' other sections.
        sql = sql & vbCrLf & " (P.IdContatto > 0)"
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & " (P.DataTransazione Between " & StringaData(DataInizio1.Text) & " And " & StringaData(DataFine.Text) & ")"

        If Escluso Then
            sql = sql & vbCrLf & " and (P.loco=1)"
        End If
        If Not IsNt(Id_sede) Then
            If Check7.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & Id_sede
                sql = sql & vbCrLf & "   )"
            ElseIf Escluso Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & Id_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & Id_sede
                sql = sql & vbCrLf & "   )"
            End If
        ElseIf Not IsNt(Id_Stato) Then
            If Not Check7.CheckState = CheckState.Checked And Not Escluso Then
                If Not IsNt(Id_Stato) Then
                    StringaUtile = SediBilAmm("P", Id_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(Id_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", Id_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            End If
        End If
        If Check3.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If
        ' Category and BudgetItem come first, then company name and Badge, then date and number,
        ' so rows for each contact within an account run together.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  contatti.nomesocietà "
        sql = sql & vbCrLf & ",  contatti.Badge "
        sql = sql & vbCrLf & ",  P.DataTransazione "
        sql = sql & vbCrLf & ",  P.NumeroTransazione"
        ExportRsetInXls("A5", sql)
        ' Column Y is the twenty-fifth exported column, up to the funder; the account report code,
        ' account name, branches and group id are exported but left outside the subtotal range.
        Stringa = "A4:Y" & N_RigheRset + 4
        '/////*******************************
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If Not IsNt(N_RigheRset) Then
            MyXl.Application.Range(Stringa).Select()
            ' In this column order these are local debit, local credit, AmountEuro and the two
            ' report-currency columns.
            Dim ScriviDaColonna As Integer() = {17, 18, 19, 21, 22}

            ' From here on errors go to L1 again, so a failing Subtotal shows its message and
            ' saves the last SQL text.
            On Error GoTo L1
            ' The groups are column 2 (Gruppi), column 4 (Sottogruppi) and column 7 (company
            ' name), unlike the columns 1, 3 and 6 used on the other sheets.
            MyXl.Application.Selection.Subtotal(GroupBy:=2, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=ScriviDaColonna, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=4, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=ScriviDaColonna, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=7, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=ScriviDaColonna, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
        End If
        MyXl.Application.Visible = False
        '*************Fine secondo


        DataComodo = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio0.Text))
        DateStart = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio0.Text))
        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text))

        MyXl.Application.Visible = True
        ' The contact balance sheet sums each account per contact and per currency, project,
        ' funder and branch; unlike Bal SubAccounts it has no HAVING, so groups that net to zero
        ' are listed too.
        FocusSheet("Bal Deb-Creditors")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Visible = False
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio0.Text & " And " & DataFine.Text
        MyXl.Application.Cells(1, 1).Font.Bold = True
        If Not IsNt(Id_Progetto) Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 1).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not IsNt(C_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If
        ' Only this sheet adds the contact type, in row 3 column 3.
        If Not IsNt(C_TipoAnagrafe) Then
            MyXl.Application.Cells(3, 3).Value = "Kind:" & CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_TipoAnagrafe)
        End If
        verofalso = False
        sql = " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As BLine"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  Contatti.Badge "
        sql = sql & vbCrLf & ",  contatti.nomesocietà "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  Sum(P.ImportoDepositi) As DareVal "
        sql = sql & vbCrLf & ",  Sum(P.ImportoPrelievi) as AvereVal"
        sql = sql & vbCrLf & ",  Sum(P.DareBLoco) As DareEuro"
        sql = sql & vbCrLf & ",  Sum(P.AvereBLoco) AS AvereEuro "
        sql = sql & vbCrLf & ",  Sum(P.DareBLoco-AvereBLoco) As Balance "
        sql = sql & vbCrLf & ",  P.IsoValuta"
        sql = sql & vbCrLf & ",  Sum(P.DareRendiconto) as DareRendiconto"
        sql = sql & vbCrLf & ",  Sum(P.AvereRendiconto) as AvereRendiconto "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città as SedeAmministrativa"
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge INNER JOIN "
        sql = sql & vbCrLf & " Partitadoppia AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        sql = sql & vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        sql = sql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        sql = sql & vbCrLf & " INNER JOIN valute ON P.IDvaluta = valute.id "
        sql = sql & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        sql = sql & vbCrLf & " LEFT JOIN Contatti ON P.IDContatto =Contatti.IDContatto "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (gruppicoge.idmacro between 1 and 6)   "
        ' Here the idmacro range and the contact test are both used, so the balance covers contact
        ' rows in macro groups 1 to 6 only.
        sql = sql & vbCrLf & "  and  (P.IdContatto > 0)"
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & " (P.DataTransazione Between " & StringaData(DataInizio1.Text) & " And " & StringaData(DataFine.Text) & ")"

        If Escluso Then
            sql = sql & vbCrLf & " and (P.loco=1)"
        End If
        If Not IsNt(Id_sede) Then
            If Check7.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & Id_sede
                sql = sql & vbCrLf & "   )"
            ElseIf Escluso Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & Id_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & Id_sede
                sql = sql & vbCrLf & "   )"
            End If
        ElseIf Not IsNt(Id_Stato) Then
            If Not Check7.CheckState = CheckState.Checked And Not Escluso Then
                If Not IsNt(Id_Stato) Then
                    StringaUtile = SediBilAmm("P", Id_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(Id_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", Id_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            End If
        End If
        If Check3.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If
        ' Badge and company name are part of the grouping, so one account gives one row for each
        ' contact.
        sql = sql & vbCrLf & "GROUP BY"
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  Contatti.Badge "
        sql = sql & vbCrLf & ",  contatti.nomesocietà "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città "
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf & ",  P.IsoValuta"
        ' ORDER BY puts Category first and BudgetItem before Sottogruppi, so that the column 1, 3
        ' and 6 levels below find their groups in consecutive rows.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  contatti.nomesocietà "
        sql = sql & vbCrLf & ",  Contatti.Badge "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città "
        ExportRsetInXls("A5", sql)
        ' Column Q is the seventeenth column, the project title; funder, branches and group id are
        ' exported but lie outside the subtotal range.
        Stringa = "A4:Q" & N_RigheRset + 4
        '/////*******************************
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If Not IsNt(N_RigheRset) Then
            MyXl.Application.Range(Stringa).Select()
            ' These are local debit, local credit, Balance and the two report-currency sums in
            ' this column order; the groups are column 1 (Category), column 3 (BLine) and column 6
            ' (Badge).
            Dim w As Integer() = {11, 12, 13, 15, 16}
            MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=w, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=w, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=6, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=w, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
        End If
        MyXl.Application.Visible = True
        ' The journal lists every transaction row for the period, with no contact filter and no
        ' opening or closing account test from Check3.
        FocusSheet("Journal")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Cells(1, 1).Font.Bold = True
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio1.Text & " And " & DataFine.Text
        If Not IsNt(Id_Progetto) Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 1).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not IsNt(C_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If

        On Error Resume Next
        ' The journal view has its own name, so dropping it does not touch the EstraiMastri view
        ' used for the sub-account detail.
        sql = "Drop view EstraiMastriJou" & NomePc
        cn.Execute(sql)
        On Error GoTo L1
        ' TitoloBreve is the first column so that the single subtotal level below can group on
        ' column 1.
        sql = "CREATE view EstraiMastriJou" & NomePc & " AS ("
        sql = sql & vbCrLf & " SELECT  "
        sql = sql & vbCrLf & " progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  P.DataTransazione "
        sql = sql & vbCrLf & ",  P.DataFattura"
        sql = sql & vbCrLf & ",  P.DataReport "
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As BLine"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
        sql = sql & vbCrLf & ",  contatti.nomesocietà "
        sql = sql & vbCrLf & ",  Cast(P.NumeroTransazione AS Char(8)) +' ' + elencosedi.Città As NumeroTransazione"
        sql = sql & vbCrLf & ",  P.Description "
        sql = sql & vbCrLf & ",  P.Ref_Nr "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  P.ImportoDepositi"
        sql = sql & vbCrLf & ",  P.ImportoPrelievi"
        sql = sql & vbCrLf & ",  P.DareBLoco"
        sql = sql & vbCrLf & ",  P.AvereBLoco "
        sql = sql & vbCrLf & ",  (P.DareBLoco-P.AvereBLoco) As AmountEuro "
        sql = sql & vbCrLf & ",  P.IsoValuta"
        sql = sql & vbCrLf & ",  P.DareRendiconto"
        sql = sql & vbCrLf & ",  P.AvereRendiconto "
        sql = sql & vbCrLf & ",  Conti.ContoReport"
        sql = sql & vbCrLf & ",  Conti.NomeConto "
        sql = sql & vbCrLf & ",  P.Badge "
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città as SedeAmministrativa"
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge INNER JOIN "
        sql = sql & vbCrLf & " Partitadoppia AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        sql = sql & vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        sql = sql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        sql = sql & vbCrLf & " INNER JOIN valute ON P.IDvaluta = valute.id "
        sql = sql & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        sql = sql & vbCrLf & " LEFT JOIN Contatti ON P.IDContatto =Contatti.IDContatto "
        sql = sql & vbCrLf & " WHERE "
        ' The date range, Escluso, branch and state filters are the same as in the sub-account
        ' view; no Check3 filter is added.
        sql = sql & vbCrLf & " (gruppicoge.idmacro between 1 and 6)   "
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & " (P.DataTransazione Between " & StringaData(DataInizio1.Text) & " And " & StringaData(DataFine.Text) & ")"

        If Escluso Then
            sql = sql & vbCrLf & " and (P.loco=1)"
        End If
        If Not IsNt(Id_sede) Then
            If Check7.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & Id_sede
                sql = sql & vbCrLf & "   )"
            ElseIf Escluso Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & Id_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & Id_sede
                sql = sql & vbCrLf & "   )"
            End If
        ElseIf Not IsNt(Id_Stato) Then
            If Not Check7.CheckState = CheckState.Checked And Not Escluso Then
                If Not IsNt(Id_Stato) Then
                    StringaUtile = SediBilAmm("P", Id_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(Id_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", Id_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            End If
        End If
        ' Closes the bracket after "AS (" before the view is created.
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' Ordering by project title first keeps each project's rows together for the subtotal on
        ' column 1.
        sql = "select * from EstraiMastriJou" & NomePc
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & "  TitoloBreve "
        sql = sql & vbCrLf & ",  DataTransazione "
        sql = sql & vbCrLf & ",  NumeroTransazione"
        ExportRsetInXls("A5", sql)
        ' In the journal column order these are the two currency amounts, local debit, local
        ' credit, AmountEuro and the two report-currency amounts.
        Dim ScriviDaColonna2 As Integer() = {14, 15, 16, 17, 18, 20, 21}
        ' This range ends at N+5, one row past the last data row: 100 rows fill rows 5 to 104 and
        ' give A4:W105.
        Stringa = "A4:W" & N_RigheRset + 5
        '/////*******************************
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If Not IsNt(N_RigheRset) Then
            MyXl.Application.Range(Stringa).Select()
            ' Replace:=True swaps out any subtotals already in the range, and only one level is
            ' used here.
            MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=ScriviDaColonna2, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Visible = False
        End If
        ' Errors are ignored from here to the end, so a view that is already missing does not show
        ' a message.
        On Error Resume Next
        sql = "Drop view EstraiMastri" & NomePc
        cn.Execute(sql)
        ' DateStart and DateEnd are set once more from DataInizio0 and DataFine before the views
        ' are dropped and the workbook is saved.
        DateStart = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio0.Text))
        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text))

        verofalso = False

        On Error Resume Next
        ' These views are dropped with errors ignored, so any of them that does not exist is
        ' simply skipped.
        sql = "Drop view EstraiAperture" & NomePc
        cn.Execute(sql)
        sql = "Drop view EstraiVariazioni" & NomePc
        cn.Execute(sql)
        sql = "DROP View ExpRiepVar" & NomePc
        cn.Execute(sql)

        MyXl.Application.Visible = False
        ' Day and month are zero-padded to two digits each. Day 11 month 1 gives "1101" and day 1
        ' month 11 gives "0111" before the year.
        NomeFile = "Bookkeeping_" & Format(Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text), "00") & Format(Microsoft.VisualBasic.DateAndTime.Month(DataFine.Text), "00") & Microsoft.VisualBasic.DateAndTime.Year(DataFine.Text)
        ' The workbook is saved through SalvaXls with a name built from DataFine.
        SalvaXls(NomeFile)

        ' Exit Sub keeps a normal run from falling into the error handler below.
        Exit Sub
' MsgBox shows the error and SalvaInTxtComando stores the sql text that was being built or run.
' Resume Next then goes on with the statement after the one that failed, so a failed CREATE VIEW
' lets the later steps run against whatever view exists.
L1:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


End Class
