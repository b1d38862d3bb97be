' Builds a project analysis workbook for a year and the two years before it. It writes one row for
' each record the query returns, with amounts per year and each amount's share of that year's
' total, and a totals row above the data. The steps run in a fixed order: GetExcel opens the file,
' and FocusSheet picks the sheet that later Cells and Selection calls act on. A recordset then
' fills rows from 5 down, row 4 gets total formulas over those rows, and SalvaXls saves the
' workbook. MyXl, xlSheet, rrcd1, cn and sql are not declared here, so they are shared with other
' code, which is why Close_rrcd runs before rrcd1 is reopened and again after it is read.
Imports ADODB
Imports MyEx = Microsoft.Office.Interop.Excel

Partial Module StampeBilanci1_14
    ''' <summary>
    ''' Anno is read but never assigned, so passing it ByRef does not change the caller's variable.
    ''' The report covers Anno - 2 through Anno.
    ''' </summary>
    Public Sub Crea_ExcelAnalisiProgettiAnnoMae(ByRef Anno As Integer)
        Dim ElencoFile As String
        Dim Rg As Short
        Dim FileOpenError As Boolean
        Dim Colonna As Short
        Dim RigaTot As Integer
        Dim nf, daprendere As Integer
        Dim Quota As Double
        Dim prDat As New Recordset

        ' Returns before any workbook is opened when IsNt is true for Anno.
        If IsNt(Anno) Then
            Exit Sub
        End If

        ' The workbook is built in the temporary folder and then saved by name through SalvaXls at
        ' the end.
        ElencoFile = NomeFolderTemp & "\AnalisiProgetti.xlsx"

        Call GetExcel(ElencoFile)

        FileOpenError = False
        MyXl.Application.Visible = False

        FileOpenError = True
        '------------ Creo la prima scheda -----------------
        MyXl.Application.Visible = True

        ' From here, Cells and Selection act on the sheet FocusSheet brings forward, so the
        ' header, data and totals all land on that sheet.
        Call FocusSheet("BilancioAnno")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = MyEx.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' Repeats the previous font block and adds size 8, giving the whole sheet 8-point Times
        ' New Roman before any values are written.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = MyEx.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' Row 3 gets the year headers on every second column from E (5) to AA (27): four groups of
        ' three years. The column to the right of each year holds that amount's share of the
        ' column total. For Anno = 2020, E3, K3, Q3 and W3 read 2018.
        Rg = 3
        Colonna = 5
        MyXl.Application.Cells(Rg, Colonna).Value = Anno - 2
        MyXl.Application.Cells(Rg, Colonna + 2).Value = Anno - 1
        MyXl.Application.Cells(Rg, Colonna + 4).Value = Anno
        MyXl.Application.Cells(Rg, Colonna + 6).Value = Anno - 2
        MyXl.Application.Cells(Rg, Colonna + 8).Value = Anno - 1
        MyXl.Application.Cells(Rg, Colonna + 10).Value = Anno
        MyXl.Application.Cells(Rg, Colonna + 12).Value = Anno - 2
        MyXl.Application.Cells(Rg, Colonna + 14).Value = Anno - 1
        MyXl.Application.Cells(Rg, Colonna + 16).Value = Anno
        MyXl.Application.Cells(Rg, Colonna + 18).Value = Anno - 2
        MyXl.Application.Cells(Rg, Colonna + 20).Value = Anno - 1
        MyXl.Application.Cells(Rg, Colonna + 22).Value = Anno

        ' Data rows start at 5 because row 4 is kept for the totals that every share formula
        ' divides by.
        daprendere = 5
        Rg = daprendere

        'Elenco progetti operativi da sviluppare come sottototali
        Call Close_rrcd()
        ' Selects projects with at least one partitadoppia row charged to them on an account whose
        ' mastro is 1 or 4, dated between Anno - 2 and Anno. For Anno = 2020, that is 2018 to
        ' 2020. The left join keeps projects with no AreaBilProgetti row, and those come back with
        ' a null idareabil.
        sql = "select E.*, A.idareabil, a.cofin from progetti E "
        sql = sql & vbCrLf & " left join AreaBilProgetti A ON A.idprogetto = E.id"
        sql = sql & vbCrLf & " where exists (select year(datatransazione) from partitadoppia P inner join conti C on c.idconto=p.idconto"
        sql = sql & vbCrLf & " where p.idprogettorendiconto = E.id and (c.idmastro = 1 or c.idmastro = 4) and year(datatransazione) between " & Anno - 2 & " and " & Anno & ")"
        sql = sql & vbCrLf & " order by A.idareabil, a.cofin,titolobreve"
        ' rrcd1 and the connection cn are shared; the earlier Close_rrcd call lets rrcd1 be opened
        ' again here.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        MyXl.Application.Cells(3, 2).Value = "Progetti Movimentati nell'anno"
        ' A runtime error from here on shows its message and stops the method before the workbook
        ' is saved. On an empty recordset EOF is already true and no rows are written.
        On Error GoTo ErroreTrovato
        With rrcd1
            If Not .EOF Then .MoveFirst()
            Rg = daprendere
            Do While Not .EOF
                ' Columns A to D hold the descriptive data: short title, area name, donor and
                ' cofinancing value, each looked up from the project id.
                Colonna = 1
                MyXl.Application.Cells(Rg, Colonna).Select()
                MyXl.Application.Cells(Rg, Colonna).Value = .Fields("titolobreve").Value

                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = F_AreaProgetto(F_IdAreaProgetto(.Fields("id").Value))
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = F_Donor(.Fields("id").Value)
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = F_Cofin(.Fields("id").Value)
                MyXl.Application.Cells(Rg, Colonna).Select()

                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = F_ProventiAnno(.Fields("id").Value, Anno - 2)
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = "=(E" & Rg & "/E$4)"
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = F_ProventiAnno(.Fields("id").Value, Anno - 1)
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = "=(G" & Rg & "/G$4)"
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = F_ProventiAnno(.Fields("id").Value, Anno)
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = "=(I" & Rg & "/I$4)"
                MyXl.Application.Cells(Rg, Colonna).Select()


                ' Only projects in area 1 get columns K to AB. Rows with a null or other area jump
                ' to SaltaOltre, and those columns stay blank.
                If IsNt(.Fields("idareabil").Value) Then GoTo SaltaOltre
                If Not .Fields("idareabil").Value = 1 Then GoTo SaltaOltre
                ' Quota is the percentage left after subtracting whichever of QuotaOng, QuotaTerzi
                ' and QuotaVal are not null, for example 100 - 20 - 10 - 5 = 65. For projects
                ' without CoFin it is forced to 0.
                Quota = 100
                If Not IsNt(.Fields("QuotaOng").Value) Then Quota -= .Fields("QuotaOng").Value
                If Not IsNt(.Fields("QuotaTerzi").Value) Then Quota -= .Fields("QuotaTerzi").Value
                If Not IsNt(.Fields("QuotaVal").Value) Then Quota -= .Fields("QuotaVal").Value
                If Not .Fields("CoFin").Value Then Quota = 0

                ' Columns K, M and O hold the full yearly amount: crediti when CoFin is true,
                ' oneri otherwise. L, N and P hold their shares of row 4.
                Colonna += 1
                If .Fields("CoFin").Value Then
                    MyXl.Application.Cells(Rg, Colonna).Value = F_CreditiAnno(.Fields("id").Value, Anno - 2)
                Else
                    MyXl.Application.Cells(Rg, Colonna).Value = F_OneriAnno(.Fields("id").Value, Anno - 2)
                End If
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = "=(K" & Rg & "/K$4)"
                Colonna += 1
                If .Fields("CoFin").Value Then
                    MyXl.Application.Cells(Rg, Colonna).Value = F_CreditiAnno(.Fields("id").Value, Anno - 1)
                Else
                    MyXl.Application.Cells(Rg, Colonna).Value = F_OneriAnno(.Fields("id").Value, Anno - 1)
                End If
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = "=(M" & Rg & "/M$4)"
                Colonna += 1
                If .Fields("CoFin").Value Then
                    MyXl.Application.Cells(Rg, Colonna).Value = F_CreditiAnno(.Fields("id").Value, Anno)
                Else
                    MyXl.Application.Cells(Rg, Colonna).Value = F_OneriAnno(.Fields("id").Value, Anno)
                End If
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = "=(O" & Rg & "/O$4)"
                MyXl.Application.Cells(Rg, Colonna).Select()


                ' Columns Q, S and U hold the same three amounts scaled by Quota / 100. With Quota
                ' = 65, crediti of 1000 give 650. When CoFin is false, Quota is 0, so these cells
                ' are 0.
                Colonna += 1
                If .Fields("CoFin").Value Then
                    MyXl.Application.Cells(Rg, Colonna).Value = F_CreditiAnno(.Fields("id").Value, Anno - 2) * Quota / 100
                Else
                    MyXl.Application.Cells(Rg, Colonna).Value = F_OneriAnno(.Fields("id").Value, Anno - 2) * Quota / 100
                End If
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = "=(Q" & Rg & "/Q$4)"
                Colonna += 1
                If .Fields("CoFin").Value Then
                    MyXl.Application.Cells(Rg, Colonna).Value = F_CreditiAnno(.Fields("id").Value, Anno - 1) * Quota / 100
                Else
                    MyXl.Application.Cells(Rg, Colonna).Value = F_OneriAnno(.Fields("id").Value, Anno - 1) * Quota / 100
                End If
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = "=(S" & Rg & "/S$4)"
                Colonna += 1
                If .Fields("CoFin").Value Then
                    MyXl.Application.Cells(Rg, Colonna).Value = F_CreditiAnno(.Fields("id").Value, Anno) * Quota / 100
                Else
                    MyXl.Application.Cells(Rg, Colonna).Value = F_OneriAnno(.Fields("id").Value, Anno) * Quota / 100
                End If
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = "=(U" & Rg & "/U$4)"
                MyXl.Application.Cells(Rg, Colonna).Select()

                ' Columns W, Y and AA hold the remaining (100 - Quota) percent, so each pair Q +
                ' W, S + Y and U + AA adds back to K, M and O. With Quota = 65, 1000 gives 350
                ' here. When CoFin is false, the full oneri land here.
                Colonna += 1
                If .Fields("CoFin").Value Then
                    MyXl.Application.Cells(Rg, Colonna).Value = F_CreditiAnno(.Fields("id").Value, Anno - 2) * (100 - Quota) / 100
                Else
                    MyXl.Application.Cells(Rg, Colonna).Value = F_OneriAnno(.Fields("id").Value, Anno - 2) * (100 - Quota) / 100
                End If
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = "=(W" & Rg & "/W$4)"
                Colonna += 1
                If .Fields("CoFin").Value Then
                    MyXl.Application.Cells(Rg, Colonna).Value = F_CreditiAnno(.Fields("id").Value, Anno - 1) * (100 - Quota) / 100
                Else
                    MyXl.Application.Cells(Rg, Colonna).Value = F_OneriAnno(.Fields("id").Value, Anno - 1) * (100 - Quota) / 100
                End If
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = "=(Y" & Rg & "/Y$4)"
                Colonna += 1
                If .Fields("CoFin").Value Then
                    MyXl.Application.Cells(Rg, Colonna).Value = F_CreditiAnno(.Fields("id").Value, Anno) * (100 - Quota) / 100
                Else
                    MyXl.Application.Cells(Rg, Colonna).Value = F_OneriAnno(.Fields("id").Value, Anno) * (100 - Quota) / 100
                End If
                Colonna += 1
                MyXl.Application.Cells(Rg, Colonna).Value = "=(AA" & Rg & "/AA$4)"

' Both paths reach this point, so Rg moves down one row for each record, including skipped ones.
' Colonna is J (10) after a skip and AB (28) after a full row.
SaltaOltre:
                MyXl.Application.Cells(Rg, Colonna).Select()
                .MoveNext()
                Rg += 1
            Loop
        End With

        ' RigaTot is the first row after the data, so each range also takes in one blank row, and
        ' blank cells add nothing to SUM or AVERAGE. With no records, RigaTot is 5 and each range
        ' covers only the blank row 5.
        RigaTot = Rg
        Rg = 4
        Colonna = 1
        MyXl.Application.Cells(Rg, Colonna).Select()
        MyXl.Application.Cells(Rg, Colonna).Value = "Totale generale"
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = ""
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = ""
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = ""
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=SUM(E5:E" & RigaTot & ")"
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=AVERAGE(F5:F" & RigaTot & ")"
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=SUM(G5:G" & RigaTot & ")"
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=AVERAGE(H5:H" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=SUM(I5:I" & RigaTot & ")"
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=AVERAGE(J5:J" & RigaTot & ")"
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=SUM(K5:K" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=AVERAGE(L5:L" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=SUM(M5:M" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=AVERAGE(N5:N" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=SUM(O5:O" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=AVERAGE(P5:P" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=SUM(Q5:Q" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=AVERAGE(R5:R" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=SUM(S5:S" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=AVERAGE(T5:T" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=SUM(U5:U" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=AVERAGE(V5:V" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=SUM(W5:W" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=AVERAGE(X5:X" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=SUM(Y5:Y" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=AVERAGE(Z5:Z" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=SUM(AA5:AA" & RigaTot & ")"
        MyXl.Application.Cells(Rg, Colonna).Select()
        Colonna += 1
        MyXl.Application.Cells(Rg, Colonna).Value = "=AVERAGE(AB5:AB" & RigaTot & ")"
        '--- Formatto la tabella
        MyXl.Application.Cells(Rg, 1).Select()
        ' Row 4 gets a larger Arial font in color index 1 so it stands apart from the 8-point data
        ' rows.
        MyXl.Application.Rows("4:4").Select()
        With MyXl.Application.Selection.Font
            .NAME = "Arial"
            .Size = 10
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = MyEx.XlUnderlineStyle.xlUnderlineStyleNone
            .ColorIndex = 1
        End With
        'Coefinanziamento
        xlSheet.Range("E4").Select()
        xlSheet.Range("G4").Select()
        xlSheet.Range("I4").Select()

        xlSheet.Range("k4").Select()
        xlSheet.Range("m4").Select()
        xlSheet.Range("O4").Select()

        xlSheet.Range("Q4").Select()
        xlSheet.Range("s4").Select()
        xlSheet.Range("u4").Select()

        xlSheet.Range("W4").Select()
        xlSheet.Range("Y4").Select()
        xlSheet.Range("A4").Select()
        ' Only the row 4 share averages get a percent format. The per-row share cells keep the
        ' default format and show plain fractions.
        xlSheet.Range("F4").Select()
        MyXl.Application.Selection.NumberFormat = "0.00%"
        xlSheet.Range("H4").Select()
        MyXl.Application.Selection.NumberFormat = "0.00%"
        xlSheet.Range("J4").Select()
        MyXl.Application.Selection.NumberFormat = "0.00%"
        xlSheet.Range("L4").Select()
        MyXl.Application.Selection.NumberFormat = "0.00%"
        xlSheet.Range("N4").Select()
        MyXl.Application.Selection.NumberFormat = "0.00%"
        xlSheet.Range("P4").Select()
        MyXl.Application.Selection.NumberFormat = "0.00%"
        xlSheet.Range("R4").Select()
        MyXl.Application.Selection.NumberFormat = "0.00%"
        xlSheet.Range("T4").Select()
        MyXl.Application.Selection.NumberFormat = "0.00%"
        xlSheet.Range("V4").Select()
        MyXl.Application.Selection.NumberFormat = "0.00%"
        xlSheet.Range("X4").Select()
        MyXl.Application.Selection.NumberFormat = "0.00%"
        xlSheet.Range("Z4").Select()
        MyXl.Application.Selection.NumberFormat = "0.00%"
        xlSheet.Range("AB4").Select()
        MyXl.Application.Selection.NumberFormat = "0.00%"
        ' Fills row 4 with interior color index 40 and makes it bold.
        MyXl.Application.Rows("4:4").Select()
        With MyXl.Application.Selection.Interior
            .ColorIndex = 40
            .Pattern = MyEx.Constants.xlBoth
        End With
        MyXl.Application.Selection.Font.Bold = True
        MyXl.Application.Cells.Select()
        ' Autofit runs after all values and formulas are in place, so column widths match the
        ' final contents, including row 4.
        MyXl.Application.Cells.EntireColumn.AutoFit()
        '-- Formatto
        nf = Rg

        ' Closes rrcd1 on the normal path so that the next user of the shared recordset can open
        ' it.
        Call Close_rrcd()
        MyXl.Application.Visible = True
        ' The Riepiloghi sheet only gets the same font setup as the first sheet; this method
        ' writes no values to it.
        Call FocusSheet("Riepiloghi")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = MyEx.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = MyEx.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' Hides Excel again before SalvaXls saves the workbook under the AnalisiProgetti name.
        MyXl.Application.Visible = False

        Call SalvaXls("AnalisiProgetti")
        ' Leaves before the label below, so the message box appears only when an error jumps
        ' there.
        Exit Sub
ErroreTrovato:
        MsgBox(Err.Description)

    End Sub


End Module
