' Builds an Excel report of project charges and income from the summary table
' TmpBilancioRiassunto, then fills a second sheet with structure-share recoveries. Each section
' writes the company header from datiazienda into A1:A5. It then runs an outer project query and,
' for each project, nested queries on the recordset rrcd2. The shared row counter Riga advances
' with every line written. Totals are Excel SUM formulas whose ranges are built from Riga, so the
' order of the increments decides which rows each formula covers.
Imports Microsoft
Imports System.Data.OleDb
Imports ValmeRio.ModuliGenerali
Imports ValmeRio.ModuliPrivati
Imports ValmeRio.ModuliUniversali

Partial Module Per_excel_BilancioBi

    Public Sub Crea_Excel_Oneri_BI(ByRef DataInizio As Date, ByRef DataFine As Date)

        Dim Linea As String = ""
        Dim Linea1 As String
        Dim Dettaglio As String = ""
        Dim Azienda As String
        Dim PRiga As Integer
        Linea1 = ""
        Azienda = ""

        Riga = 0
        MyXl.Application.Visible = True
        TblInput = "select * from datiazienda"


        ' Header rows 1 to 5 come from the first datiazienda record only. The fiscal code and VAT
        ' rows are skipped when IsNt returns True, which leaves those cells as they were.
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = False Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value

            Azienda = MyXl.Application.Cells(1, 1).Value()
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value & ""
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value & ""
            If IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value & ""
            End If

            If IsNt(rrcd0.Fields("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value & ""
            End If
        End If
        rrcd0.Close()

        sql = " SELECT"
        sql = sql & vbCrLf & " progetti.Id, "
        sql = sql & vbCrLf & " progetti.titolobreve as Dettagli, "
        sql = sql & vbCrLf & " 'Oneri progetto' as Nomeconto, "
        sql = sql & vbCrLf & " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " progetti  "
        sql = sql & vbCrLf & " left JOIN  TmpBilancioRiassunto"
        sql = sql & vbCrLf & " ON TmpBilancioRiassunto.idprogettorendiconto = progetti.Id "
        sql = sql & vbCrLf & " where "
        ' Only summary rows whose idchiave begins with RGO.1 or RGO.2 and whose project id exceeds
        ' 10000001 count towards each project's amount.
        sql = sql & vbCrLf & " (idchiave like 'RGO.1%' or idchiave like 'RGO.2%')"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " TmpBilancioRiassunto.idprogettorendiconto > 10000001 "
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " progetti.Id, "
        ' One row per project, with all its charges summed under 'Oneri progetto'.
        sql = sql & vbCrLf & " progetti.titolobreve "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " ParzialeEuroConto desc "

        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' Data starts below the header. If no project qualifies, control jumps to Fine: the first
        ' sheet's rows and grand total are skipped, but the second sheet is still built.
        Riga = 6
        If rrcd1.EOF Then
            GoTo Fine
        End If
        Linea = " "

        Linea1 = " "
        Dettaglio = " "
        Azienda = " "
        Do Until rrcd1.EOF
            ' Each project leaves one empty row above it. Its summary line goes on the following
            ' row, which PRiga keeps as the top of the project's block.
            Riga = Riga + 1
            MyXl.Application.Cells(Riga, 1).Select()
            With rrcd1
                Riga = Riga + 1
                PRiga = Riga
                For N = 1 To 3
                    ' Fields 1 to 3 are the title, the fixed label and the summed amount, and they
                    ' land in columns B, C and D.
                    MyXl.Application.Cells(Riga, N + 1).Value = rrcd1.Fields(N).Value
                Next
                ' Breakdown of this project's idmacro 1 accounts, one row per account name with
                ' the largest sum first. Rows with a zero amount are dropped before summing.
                sql = " SELECT"
                sql = sql & vbCrLf & " TmpBilancioRiassunto.nomeconto as Nomeconto, "
                sql = sql & vbCrLf & " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
                sql = sql & vbCrLf & " FROM "
                sql = sql & vbCrLf & " TmpBilancioRiassunto "
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " (idprogettorendiconto = " & rrcd1.Fields("id").Value
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " (idmacro=1)"
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " not TmpBilancioRiassunto.ParzialeEuroConto =0 )"
                sql = sql & vbCrLf & " group BY "
                sql = sql & vbCrLf & " TmpBilancioRiassunto.nomeconto "
                sql = sql & vbCrLf & " ORDER BY "
                sql = sql & vbCrLf & " ParzialeEuroConto desc "

                rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' When the project has no idmacro 1 rows, no total row is written and Riga stays
                ' on the project row, so the income lines below are placed relative to it.
                If rrcd2.EOF = False Then
                    Do Until rrcd2.EOF

                        MyXl.Application.Cells(Riga, 6).Value = rrcd2.Fields(0).Value
                        ' Breakdown lines start on the project's own row PRiga, and each amount is
                        ' written with its sign reversed.
                        MyXl.Application.Cells(Riga, 7).Value = rrcd2.Fields(1).Value * (-1)
                        Riga = Riga + 1
                        rrcd2.MoveNext()
                    Loop
                    ' After the loop Riga is the first row past the breakdown, so the total row
                    ' sits just below it. Example: PRiga 8 with three accounts fills rows 8 to 10
                    ' and Riga becomes 11. H11 gets =sum(G8:G11) and I11 gets =D8-H11, the project
                    ' amount less its breakdown.
                    Stringa = "=sum(G" & PRiga & ":G" & Riga & ") "
                    MyXl.Application.Cells(Riga, 8).Value = Stringa
                    MyXl.Application.Cells(Riga, 2).Value = "Totale  " & rrcd1.Fields("dettagli").Value
                    Stringa = "=D" & PRiga & "-H" & Riga & " "
                    MyXl.Application.Cells(Riga, 9).Value = Stringa
                    For N = 1 To 9 Step 1

                        MyXl.Application.Cells(Riga, N).Font.Bold = True
                    Next
                End If

            End With
            ' rrcd2 is closed on every branch because the same recordset is reopened for the
            ' income query, and an ADO recordset cannot be opened while it is already open.
            rrcd2.Close()
            sql = " SELECT"
            sql = sql & vbCrLf & " progetti.Id, "
            sql = sql & vbCrLf & " progetti.titolobreve as Dettagli, "
            sql = sql & vbCrLf & " TmpBilancioRiassunto.Nomeconto, "
            sql = sql & vbCrLf & " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " progetti  "
            sql = sql & vbCrLf & " INNER JOIN  TmpBilancioRiassunto"
            sql = sql & vbCrLf & " ON TmpBilancioRiassunto.idprogettorendiconto = progetti.Id "
            sql = sql & vbCrLf & " where "
            ' Income lines are this project's rows on the account returned by Id_ContoIntroiti.
            ' Rows are excluded when a Partitadoppia entry with the same transaction number and
            ' sede posts to an account returned by Id_contoApertura, Id_contoChiusuraP or
            ' Id_contoChiusuraE.
            sql = sql & vbCrLf & "  TmpBilancioRiassunto.idconto=" & Id_ContoIntroiti()
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = " & rrcd1.Fields("id").Value
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & ")))  "
            sql = sql & vbCrLf & " group BY "
            sql = sql & vbCrLf & " progetti.Id, "
            sql = sql & vbCrLf & " TmpBilancioRiassunto.nomeconto, "
            sql = sql & vbCrLf & " progetti.titolobreve "
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & vbCrLf & " progetti.titolobreve, "
            sql = sql & vbCrLf & " ParzialeEuroConto desc "

            rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd2.EOF = False Then
                ' Two rows of spacing separate the income lines from the charges. Each account
                ' gets one row, with the title in B and the account name in C.
                Riga = Riga + 2
                Do Until rrcd2.EOF

                    For N = 1 To 2
                        MyXl.Application.Cells(Riga, N + 1).Value = rrcd2.Fields(N).Value
                    Next
                    Riga = Riga + 1

                    rrcd2.MoveNext()
                Loop
            End If

            rrcd2.Close()
            ' The next project starts two rows further down, plus the blank row added at the top
            ' of the loop.
            Riga = Riga + 2
            PRiga = Riga
            rrcd1.MoveNext()


        Loop

        ' Grand totals sit two rows below the last written line and sum each column from row 6
        ' down to the row just above. Example: if Riga is 20 after the loop, it becomes 22 and D22
        ' gets =sum(D6:D21).
        Riga = Riga + 2


        Stringa = "=sum(D6:D" & Riga - 1 & ") "
        MyXl.Application.Cells(Riga, 4).Value = Stringa
        MyXl.Application.Cells(Riga, 2).Value = "Totale  Oneri e proventi"
        Stringa = "=sum(G6:G" & Riga - 1 & ") "
        MyXl.Application.Cells(Riga, 7).Value = Stringa
        Stringa = "=sum(H6:H" & Riga - 1 & ") "
        MyXl.Application.Cells(Riga, 8).Value = Stringa

        Stringa = "=sum(I6:I" & Riga - 1 & ") "
        MyXl.Application.Cells(Riga, 9).Value = Stringa

        For N = 1 To 9

            MyXl.Application.Cells(Riga, N).Font.Bold = True
        Next


Fine:
        ' Reached both after the grand totals and by the jump when no project qualified, and rrcd1
        ' is still open on either path. From this statement onward any run-time error is ignored
        ' and execution continues with the next line.
        On Error Resume Next
        rrcd1.Close()

        ' After FocusSheet is called with RecuperoQuoteStruttura, every cell of the active sheet
        ' is selected and set to Times New Roman size 8 with no underline or other effects, before
        ' any data is written.
        FocusSheet("RecuperoQuoteStruttura")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' The same company header as in the first section, written again on this sheet.
        TblInput = "select * from datiazienda"


        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = False Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value

            Azienda = MyXl.Application.Cells(1, 1).Value()
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value & ""
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value & ""
            If IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value & ""
            End If

            If IsNt(rrcd0.Fields("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value & ""
            End If
        End If
        rrcd0.Close()

        ' One row per project and account for the account returned by IdContoLeggiRecupero,
        ' ordered by title with the largest sum first.
        sql = " SELECT"
        sql = sql & vbCrLf & " progetti.Id, "
        sql = sql & vbCrLf & " progetti.titolobreve as Dettagli, "
        sql = sql & vbCrLf & " Nomeconto, "
        sql = sql & vbCrLf & " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " progetti  "
        sql = sql & vbCrLf & " left JOIN  TmpBilancioRiassunto"
        sql = sql & vbCrLf & " ON TmpBilancioRiassunto.idprogettorendiconto = progetti.Id "
        sql = sql & vbCrLf & " where TmpBilancioRiassunto.idconto=" & IdContoLeggiRecupero()
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " progetti.Id, "
        sql = sql & vbCrLf & " TmpBilancioRiassunto.nomeconto, "
        sql = sql & vbCrLf & " progetti.titolobreve "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " ParzialeEuroConto desc "
        ' rrcd1 was already closed at Fine, so any error this Close raises is passed over. The
        ' call makes sure the recordset is closed before it is reopened.
        On Error Resume Next
        rrcd1.Close()
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' Rows restart at 6. If there are no recovery rows, the jump to Fine1 skips both the lines
        ' and the total.
        Riga = 6
        If rrcd1.EOF Then
            GoTo Fine1
        End If
        Linea = " "
        Linea1 = " "
        Dettaglio = " "
        Azienda = " "

        Do Until rrcd1.EOF
            With rrcd1
                Riga = Riga + 1
                MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields(1).Value
                MyXl.Application.Cells(Riga, 3).Value = rrcd1.Fields(2).Value
                ' Each row gives one line, with the title in B, the account in C and the sum with
                ' its sign reversed in D. No spacing separates projects.
                MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields(3).Value * (-1)

                .MoveNext()
            End With
        Loop
        ' The total sits two rows below the last line. Example: with the last line at row 12, Riga
        ' becomes 14 and D14 gets =sum(D6:D13).
        Riga = Riga + 2


        Stringa = "=sum(D6:D" & Riga - 1 & ") "
        MyXl.Application.Cells(Riga, 4).Value = Stringa
        MyXl.Application.Cells(Riga, 2).Value = "Totale  Recupero Quote struttura"
        For N = 1 To 9

            MyXl.Application.Cells(Riga, N).Font.Bold = True
        Next
        rrcd1.Close()

Fine1:
        ' Both paths into Fine1 call Close_rrcd before the Excel window is hidden again and the
        ' procedure leaves through Exit Sub.
        Call Close_rrcd()
        MyXl.Application.Visible = False
        Exit Sub
        Resume Fine
    End Sub
End Module
