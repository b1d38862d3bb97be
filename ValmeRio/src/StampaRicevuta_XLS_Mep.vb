' Builds Excel budget-monitoring (MEP) sheets through the shared Interop object MyXl. XLS_Mep lays
' out header rows 4 to 6 on the active sheet, with SUM formulas over rows 7 to 700. It then walks
' the shared recordset rrcd1, which must be open before the call, writing one budget line per row.
' Spending per account comes from an ADO query on the accounting table NomeContabilità, and
' monthly forecast and spent values come from helper functions. XLS_MepRapido instead copies the
' per-PC MEP table, with its column names, into a new sheet.
Imports Microsoft.Office.Interop

Partial Module StampaRicevuta

    ''' <summary>
    ''' Columns A to F hold the budget line, description, currency, revised budget, spent and
    ''' unspent. From column G, each month from DataAvvio's month through DataClose gets a
    ''' Prev/Spent pair, and four comparison columns close the table.
    ''' </summary>
    Public Sub XLS_Mep(ByRef DataAvvio As Date, ByRef DataClose As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Option5 As Boolean)
        Dim NumRighe As Integer

        rrD = 0
        MyXl.Application.Visible = True

        MyXl.Application.Cells(4, 1).Value = "Budget Item"
        MyXl.Application.Cells(4, 2).Value = "Description"
        MyXl.Application.Cells(4, 3).Value = "Curr"

        MyXl.Application.Cells(4, 4).Value = "Global Budget"
        ' Lettera gives the column letter for A1 references, so column 4 yields =SUM(D7:D700);
        ' data rows past 700 are left out of every row-6 total.
        Stringa = "=SUM(" & Lettera(4) & "7:" & Lettera(4) & "700)"
        MyXl.Application.Cells(6, 4).Value = Stringa

        MyXl.Application.Cells(4, 5).Value = "Spent"
        Stringa = "=SUM(" & Lettera(5) & "7:" & Lettera(5) & "700)"
        MyXl.Application.Cells(6, 5).Value = Stringa

        MyXl.Application.Cells(4, 6).Value = "Unspent"
        Stringa = "=SUM(" & Lettera(6) & "7:" & Lettera(6) & "700)"
        MyXl.Application.Cells(6, 6).Value = Stringa

        Col = 6
        Rig = 4
        ' Adding one day makes the count match the month-end loop below: 15 Jan to 15 Dec gives 11
        ' months and 11 loop passes, and 15 Jan to 31 Dec counts to 1 Jan, giving 12 for 12
        ' passes.
        NumRighe = Int(DateDiff(DateInterval.Month, DataAvvio, DataClose.AddDays(1)))
        NumRighe = (NumRighe * 2)
        ' The six fixed columns plus the four closing columns make NumRighe the index of the last
        ' used column; 12 months give 24 + 10 = 34.
        NumRighe = NumRighe + 6 + 2 + 1 + 1

        FormattaRigaMep(Rig, NumRighe)
        FormattaRigaMep(Rig + 1, NumRighe)

        Dim RigaPrimoMeseD As Date
        ' Day 0 of the next month is the last day of DataAvvio's month, e.g. 15 Jan 2020 becomes
        ' 31 Jan 2020.
        RigaPrimoMeseD = DateSerial(Year(DataAvvio), Month(DataAvvio) + 1, 0)
        While RigaPrimoMeseD <= DataClose
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            With MyXl.Application.Selection.Interior
            End With

            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value = RigaPrimoMeseD
            ' Stepping through day 0 again keeps the date on a month end regardless of month
            ' length: 31 Jan 2020 becomes DateSerial(2020, 3, 0) = 29 Feb 2020.
            RigaPrimoMeseD = DateSerial(Year(RigaPrimoMeseD), Month(RigaPrimoMeseD) + 2, 0)

            ' The month-end date header is merged across that month's Prev and Spent columns.
            Stringa = Lettera(Col) & Rig & ":" & Lettera(Col + 1) & Rig
            MyXl.Application.Range(Stringa).Select()

            ' From here until the row loop, errors are ignored, including a failed merge.
            On Error Resume Next
            MyXl.Application.Selection.Merge()
            With MyXl.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlCenter
                .VerticalAlignment = Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = True
            End With


            MyXl.Application.Cells(Rig + 1, Col).Value = "Prev"
            Stringa = "=SUM(" & Lettera(Col) & "7:" & Lettera(Col) & "700)"
            MyXl.Application.Cells(Rig + 2, Col).Value = Stringa
            Col = Col + 1
            MyXl.Application.Cells(Rig + 1, Col).Value = "Spent"

            Stringa = "=SUM(" & Lettera(Col) & "7:" & Lettera(Col) & "700)"
            MyXl.Application.Cells(Rig + 2, Col).Value = Stringa
        End While

        Col = Col + 1
        MyXl.Application.Cells(Rig + 1, Col).Value = "Total Prev"
        Stringa = "=SUM(" & Lettera(Col) & "7:" & Lettera(Col) & "700)"
        MyXl.Application.Cells(Rig + 2, Col).Value = Stringa

        Col = Col + 1
        MyXl.Application.Cells(Rig + 1, Col).Value = "Total Spent"
        Stringa = "=SUM(" & Lettera(Col) & "7:" & Lettera(Col) & "700)"
        MyXl.Application.Cells(Rig + 2, Col).Value = Stringa

        Col = Col + 1
        MyXl.Application.Cells(Rig + 1, Col).Value = "Balance"
        Stringa = "=SUM(" & Lettera(Col) & "7:" & Lettera(Col) & "700)"
        MyXl.Application.Cells(Rig + 2, Col).Value = Stringa

        Col = Col + 1
        MyXl.Application.Cells(Rig + 1, Col).Value = "UnPlanned"
        Stringa = "=SUM(" & Lettera(Col) & "7:" & Lettera(Col) & "700)"
        MyXl.Application.Cells(Rig + 2, Col).Value = Stringa

        ' Rig becomes 7, the first row inside the SUM ranges; because the loop increments Rig
        ' before writing, data starts at row 8.
        Rig = Rig + 3
        FormattaRigaMep(Rig, NumRighe)

        Dim categoria As String
        Dim conto As Double
        Dim RigaFor As Integer
        ' With categoria empty, the first record opens a category header row.
        categoria = ""
        rrD = 0

        While rrcd1.EOF = False
            ' Errors are not ignored inside the row loop, so a failing cell write or field read
            ' stops the sheet instead of writing the row.
            On Error GoTo 0
            conto = rrcd1.Fields("idconto").Value
            RigaFor = 0
            Col = 0
            Rig = Rig + 1
            FormattaRigaMep(Rig, NumRighe)
            ' Each record is compared only with the previous one, so a category that appears again
            ' later, after a different one, gets a second header row.
            If IsNt(categoria) Or Not (categoria = rrcd1.Fields("category").Value) Then
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("category").Value
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("tipoconto").Value
                categoria = rrcd1.Fields("category").Value
                Rig = Rig + 1
                FormattaRigaMep(Rig, NumRighe)
                Col = 0
            End If


            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("ContoReport").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("nomeconto").Value
            Col = Col + 1
            ' The currency cell repeats the description of Id_Valuta from the valute table, looked
            ' up anew for every row.
            MyXl.Application.Cells(Rig, Col).Value = CaricaValore("valute", "descrizione", "id", Id_Valuta)

            MyXl.Application.Cells(Rig, Col).Select()
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("budgetrevised").Value

            ' Spent is the sum of DareRendiconto minus AvereRendiconto for this account.
            sql = " SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetR"
            sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
            sql = sql & vbCrLf & " where " & NomeContabilità & ".idconto = " & conto

            ' The period filter applies only when both dates are set; Option5 filters on
            ' DataReport, otherwise on datatransazione.
            If IsNt(DataFine) = False And IsNt(DataInizio) = False Then
                sql = sql & vbCrLf & " and "
                If Option5 = True Then
                    sql = sql & NomeContabilità & ".DataReport " & "between "
                Else
                    sql = sql & NomeContabilità & ".datatransazione " & "between  "
                End If
                sql = sql & StringaData(DataInizio)
                sql = sql & vbCrLf & " and "
                sql = sql & StringaData(DataFine)

            End If

            ' Transactions are skipped when any line with the same NumeroTransazione and idsede
            ' posts to the opening or either closing account.
            sql = sql & vbCrLf & " and  (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  idconto FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " B.Idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or B.Idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or B.Idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & ")))  "

            rrcd10.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            ' With no matching movements the sum is null and column E stays blank, while column F
            ' below still evaluates D minus E.
            If IsNt(rrcd10.Fields("BudgetR").Value) = False Then
                MyXl.Application.Cells(Rig, Col).Value = rrcd10.Fields("BudgetR").Value
            End If
            Col = Col + 1
            ' Relative R1C1 formula: unspent equals column D minus column E on the same row.
            Stringa = "=RC[-2]-RC[-1]"
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            rrcd10.Close()

            ' Restarting at column 6 and at the same first month end as the header loop keeps each
            ' value under its own Prev/Spent header.
            Col = 6

            RigaPrimoMeseD = DateSerial(Year(DataAvvio), Month(DataAvvio) + 1, 0)
            While RigaPrimoMeseD <= DataClose
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Select()
                MyXl.Application.Cells(Rig, Col).Value = PerExcel_Previsionali.F_ForecastConto(conto, Year(RigaPrimoMeseD), Month(RigaPrimoMeseD), Id_Valuta)
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Select()
                MyXl.Application.Cells(Rig, Col).Value = F_SpesoReportMeseRep(conto, RigaPrimoMeseD)
                RigaPrimoMeseD = DateSerial(Year(RigaPrimoMeseD), Month(RigaPrimoMeseD) + 2, 0)
            End While
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            ' For 3 months, NumRighe is 16 and this cell is column 13, so RC[-6] points to column
            ' 7, the first Prev column.
            Stringa = "=RC[-"
            Stringa = Stringa & NumRighe - (11 - 1) & "]"
            For RigaFor = 11 To NumRighe - 2 - 1
                ' This increment plus Next steps RigaFor by 2, taking values 12 and 14 for
                ' NumRighe 16. That adds RC[-4] and RC[-2], giving =RC[-6]+RC[-4]+RC[-2], the Prev
                ' columns 7, 9 and 11.
                RigaFor = RigaFor + 1
                Stringa = Stringa & "+RC[-" & NumRighe - 8 - (RigaFor - 8) & "]"
            Next
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            Col = Col + 1
            ' Written one column further right, the same relative formula sums the Spent columns
            ' 8, 10 and 12 for Total Spent.
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            ' Balance is Total Prev minus Total Spent.
            Stringa = "=" & Lettera(Col - 2) & Rig & "-" & Lettera(Col - 1) & Rig
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            ' UnPlanned is the revised budget in column D minus Total Prev, three columns to the
            ' left.
            Stringa = "=D" & Rig & "-" & Lettera(Col - 3) & Rig
            MyXl.Application.Cells(Rig, Col).Value = Stringa

            ' Skipping MoveNext would rewrite the same record forever, since the loop ends only at
            ' EOF.
            rrcd1.MoveNext()
        End While
        Rig = Rig + 1
        FormattaRigaMep(Rig, NumRighe)

        ' The selection spans from the row-6 totals in column D to the last column and the closing
        ' formatted row.
        xlSheet.Range("D6:" & Lettera(NumRighe) & Rig).Select()

        ' Close_rrcd runs only after the loop reaches EOF; Exit Sub keeps execution from falling
        ' into L0.
        Close_rrcd()
        Exit Sub
L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' The quick budget-monitoring sheet: adds a sheet MEP to the open workbook and writes there the
    ''' project, the period, the office and the currency, then the MEP table that CaricaMepTemp has
    ''' just filled (one row per budget line with its Mese/Spese pair for each month of the anni
    ''' years, GlobalBudget, Spent, Unspent) under its column names.
    ''' </summary>
    Public Sub XLS_MepRapido(ByVal C_progetto As Double, ByVal anni As Integer, ByVal Dataini As Date, ByVal datafin As Date, ByVal C_Sede As Double, ByVal Valuta As String)
        ' Excel rejects a duplicate sheet name, so the Name assignment fails if the workbook
        ' already has a MEP sheet.
        Dim Foglio As Object = MyXl.Application.Sheets.Add(After:=MyXl.Application.Sheets(MyXl.Application.Sheets.Count))
        Foglio.Name = "MEP"
        FocusSheet("MEP")
        MyXl.Application.Cells(1, 1).Value = F_TitoloBreve(C_progetto)
        MyXl.Application.Cells(2, 1).Value = Dataini
        MyXl.Application.Cells(2, 2).Value = datafin
        ' The office city is written only when C_Sede is set.
        If Not IsNt(C_Sede) Then MyXl.Application.Cells(2, 3).Value = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        MyXl.Application.Cells(3, 1).Value = Valuta
        Dim Colonne As New ADODB.Recordset
        ' WHERE 1 = 0 returns no rows, only the field list, which supplies the row-4 headers in
        ' table order.
        Colonne.Open("SELECT * FROM MEP" & NomePc & " WHERE 1 = 0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        For c As Integer = 0 To Colonne.Fields.Count - 1
            MyXl.Application.Cells(4, c + 1).Value = Colonne.Fields(c).Name
        Next
        Colonne.Close()
        ' Rows are written from A5, directly under the headers, in the same field order as SELECT
        ' *.
        ExportRsetInXls("A5", "SELECT * FROM MEP" & NomePc)
    End Sub

End Module
