' Builds the year-end project analysis on the "ChiusuraAnno" sheet of an Excel workbook, with one
' row per project from the EstrazioneAnalisiprogetti query. Each row is filled from recordset
' fields and from the F_ functions, which all receive the shared C_Progetto and Anno values. A
' totals row of SUM formulas follows the data. The workbook is then saved under a name that
' includes Anno. The row cursor i, C_Progetto, Anno, rrcd1, cn, MyXl and xlSheet are not declared
' in the method, so their state is shared with the rest of the form.
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    Public Sub Crea_ExcelAnalisiChiusuraAnno()
        Dim r As Integer
        Dim riga As Integer
        Dim k As String
        Dim ris As ADODB.Recordset
        ris = New ADODB.Recordset
        Dim idprogetto As Integer
        Dim FinGrassetto As Boolean
        Dim Colonna As Short
        Dim s As String
        Dim C3 As String


        ' The workbook is opened from the temp folder through GetExcel. The later cell calls all
        ' go through MyXl.Application, so GetExcel has to set MyXl before anything else runs.
        k = NomeFolderTemp & "\AnalisiProgetti.xlsx"
        GetExcel(k)

        FinGrassetto = True
        MyXl.Application.Visible = False
        FinGrassetto = True
        ' Excel stays visible while the rows are written. It is hidden again only just before
        ' saving, on the normal path.
        MyXl.Application.Visible = True
        k = "ChiusuraAnno"
        ' FocusSheet has to make "ChiusuraAnno" active here, because every later Cells call goes
        ' to whatever sheet is active.
        FocusSheet(k)

        ' Selecting every cell makes the font settings below apply to the whole sheet, not only to
        ' A1.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        i = 2



        ' Data starts on row 5. The SUM ranges in the totals row hard-code "5" as their first row,
        ' so changing riga also means editing those formulas.
        riga = 5


        i = riga

        Close_rrcd()
        ' A row is written for each record in titolobreve order. Columns A to W follow the order
        ' of the assignments in the loop body.
        rrcd1.Open("select * from EstrazioneAnalisiprogetti order by titolobreve", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        On Error Resume Next
        ' From here on, any runtime error jumps to errori and only shows the message. On that path
        ' rrcd1 stays open and SalvaXls is not called.
        On Error GoTo errori
        With rrcd1
            .MoveFirst()
            i = riga
            Do While Not .EOF

                ' C_Progetto is shared state. Every F_ call in this iteration reads the project id
                ' set here.
                C_Progetto = .Fields("idprogetto").Value
                Colonna = 1
                MyXl.Application.Cells(i, Colonna).Select()
                MyXl.Application.Cells(i, Colonna).Value = .Fields("titolobreve").Value

                ' The text from F_Donor is added to the short title after one space, in the same
                ' cell.
                MyXl.Application.Cells(i, Colonna).Value = MyXl.Application.Cells(i, Colonna).Value & " " & F_Donor(C_Progetto)
                Colonna = Colonna + 1


                MyXl.Application.Cells(i, Colonna).Value = Anno
                Colonna = Colonna + 1

                MyXl.Application.Cells(i, Colonna).Value = .Fields("IdDateStart").Value
                Colonna = Colonna + 1

                MyXl.Application.Cells(i, Colonna).Value = .Fields("IdDateProroga").Value
                Colonna = Colonna + 1


                MyXl.Application.Cells(i, Colonna).Value = .Fields("Budget").Value
                Colonna = Colonna + 1


                MyXl.Application.Cells(i, Colonna).Value = F_BudgetRealizzato(C_Progetto, Anno)
                Colonna = Colonna + 1


                MyXl.Application.Cells(i, Colonna).Value = F_ImponibileForfait(C_Progetto, Anno)
                Colonna = Colonna + 1

                MyXl.Application.Cells(i, Colonna).Value = F_ImportiForfait(C_Progetto, Anno)
                Colonna = Colonna + 1

                MyXl.Application.Cells(i, Colonna).Value = F_ProventiCParte(C_Progetto, Anno)
                Colonna = Colonna + 1


                MyXl.Application.Cells(i, Colonna).Value = F_ProventiOngValorizzati(C_Progetto, Anno)
                Colonna = Colonna + 1

                MyXl.Application.Cells(i, Colonna).Value = F_ProventiOngCash(C_Progetto, Anno)
                Colonna = Colonna + 1

                MyXl.Application.Cells(i, Colonna).Value = F_ProventiAltri(C_Progetto, Anno)
                Colonna = Colonna + 1

                MyXl.Application.Cells(i, Colonna).Value = F_AltriProventi(C_Progetto, Anno)
                Colonna = Colonna + 1

                MyXl.Application.Cells(i, Colonna).Value = F_ProventiProgettiRealizzati(C_Progetto, Anno)
                Colonna = Colonna + 1

                MyXl.Application.Cells(i, Colonna).Value = F_IncrementoFondoCParte(C_Progetto, Anno)
                Colonna = Colonna + 1


                MyXl.Application.Cells(i, Colonna).Value = F_IncrementoFondoOng(C_Progetto, Anno)
                Colonna = Colonna + 1


                MyXl.Application.Cells(i, Colonna).Value = F_IncrementoFondoAltri(C_Progetto, Anno)
                Colonna = Colonna + 1


                ' Column R holds F_CreditiProgettiRealizzati plus the realized budget, minus the
                ' realized revenue. For example, 100 + (500 - 300) = 300.
                MyXl.Application.Cells(i, Colonna).Value = F_CreditiProgettiRealizzati(C_Progetto) + (F_BudgetRealizzato(C_Progetto, Anno) - F_ProventiProgettiRealizzati(C_Progetto, Anno))
                Colonna = Colonna + 1


                ' F_Introiti is called with 0 as its first argument. The result is both shown in
                ' column S and subtracted again in column W.
                MyXl.Application.Cells(i, Colonna).Value = F_Introiti(0, C_Progetto)
                Colonna = Colonna + 1


                MyXl.Application.Cells(i, Colonna).Value = F_FondoCParte(C_Progetto) + F_ProventiCParte(C_Progetto, Anno)
                Colonna = Colonna + 1

                MyXl.Application.Cells(i, Colonna).Value = F_FondoONG(C_Progetto) + F_ProventiOngValorizzati(C_Progetto, Anno) + F_ProventiOngCash(C_Progetto, Anno) + F_AltriProventi(C_Progetto, Anno)
                Colonna = Colonna + 1


                MyXl.Application.Cells(i, Colonna).Value = F_FondoAltri(C_Progetto) + F_ProventiAltri(C_Progetto, Anno)
                Colonna = Colonna + 1

                ' Column W recomputes the column R figure and keeps only the share left after the
                ' three quotas, then subtracts F_Introiti. For example, with a credit of 1000 and
                ' quotas of 10, 20 and 5, the share is 65%, giving 650; minus introiti of 200, the
                ' cell gets 450. The last column is not followed by an increment of Colonna.
                MyXl.Application.Cells(i, Colonna).Value = ((F_CreditiProgettiRealizzati(C_Progetto) + (F_BudgetRealizzato(C_Progetto, Anno) - F_ProventiProgettiRealizzati(C_Progetto, Anno))) * (100 - F_QuotaAltri(C_Progetto) - F_QuotaOng(C_Progetto) - F_QuotaTerzi(C_Progetto))) / 100 - F_Introiti(0, C_Progetto)

                ' Moving i and the recordset together keeps one sheet row per record.
                i = i + 1
                .MoveNext()
            Loop
        End With

        ' After the loop, i is already one past the last data row. The two increments leave two
        ' blank rows. With 3 records, data fills rows 5 to 7 and the totals go on row 10.
        i = i + 1
        i = i + 1
        Colonna = 1
        MyXl.Application.Cells(i, Colonna).Value = "Totale generale"

        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = ""
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = ""
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = ""
        Colonna = Colonna + 1
        ' Each total covers row 5 to the row just above the totals row, so the range also takes in
        ' the two blank rows. Columns B to D (year and dates) get no total.
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(E5:E" & i - 1 & ")"
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(F5:F" & i - 1 & ")"
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(G5:G" & i - 1 & ")"
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(H5:H" & i - 1 & ")"
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(I5:I" & i - 1 & ")"
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(J5:J" & i - 1 & ")"
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(K5:K" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(L5:L" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(M5:M" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(N5:N" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(O5:O" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(P5:P" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(Q5:Q" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(R5:R" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(S5:S" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(T5:T" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(U5:U" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(V5:V" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = "=SUM(W5:W" & i - 1 & ")"
        MyXl.Application.Cells(i, Colonna).Select()
        Colonna = Colonna + 1
        ' Columns X and Y of the totals row are set to empty strings. The data rows reach only
        ' column W.
        MyXl.Application.Cells(i, Colonna).Value = ""
        Colonna = Colonna + 1
        MyXl.Application.Cells(i, Colonna).Value = ""
        MyXl.Application.Cells(i, Colonna).Select()

        MyXl.Application.Cells(1, 1).Select()
        r = i
        rrcd1.Close()
        ' Excel is hidden before saving. SalvaXls receives only the base name "AnalisiProgetti_"
        ' followed by the year.
        MyXl.Application.Visible = False
        s = "AnalisiProgetti_" & Anno
        SalvaXls(s)
        ' Exit Sub stops the normal path from falling into the error handler below.
        Exit Sub
errori:
        ' Only the error text is shown. Excel may still be visible at this point, with the partly
        ' filled sheet left unsaved.
        MsgBox(Err.Description)
    End Sub
End Class
