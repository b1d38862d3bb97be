' Exports transfer-account movements from the accounting table to an Excel workbook, filtered by
' project, office, currency and date range, with one three-column block per combination of
' currency and offices. A first grouped query collects each distinct combination of currency,
' competence office and administering office into three parallel arrays, and the column blocks are
' laid out from those arrays. A second query with the same filters reads the individual movements
' and writes them one per row, copying each into the block whose combination matches. Sum rows,
' frozen panes and a save under the form's name finish the export. The recordset rrcd1, the
' connection cn and the globals in VariabiliComuni carry state between the steps, so the grouped
' query must be closed before the detail query opens.
Imports ADODB
Imports Microsoft.Office.Interop.Excel.XlUnderlineStyle

Partial Class Movimenti_mastri_trasf
    Inherits System.Windows.Forms.Form

    Private Sub Esporta_MovValutaSede()

        ' When project and office are both empty the method returns before touching Excel, so at
        ' least one of the two must be set.
        If IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) Then Exit Sub

        Dim SecondoCiclo, i As Integer

        ' Opens the workbook from the temp folder; both sheets used below, Mastri and
        ' MovimentiConti, are expected in it.
        GetExcel(VariabiliComuni.NomeFolderTemp & "\" & "Mastri.xlsx")

        MyXl.Application.Visible = True

        FocusSheet("Mastri")
        ' Selects every cell of the sheet so the font settings below apply to the whole sheet.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With
        ' Adds size 8 to the same settings, leaving the sheet in Times New Roman 8 with no
        ' underline, strikethrough or shadow.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With

        ' From here on, any runtime error jumps to lbl_errore, which resumes at the next
        ' statement.
        On Error GoTo lbl_errore

        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If


        ' Grouped query with one row per distinct currency, competence office and administering
        ' office among transfer-account entries. The ordering sets the left-to-right order of the
        ' column blocks.
        VariabiliComuni.sql = "select "
        VariabiliComuni.sql += vbCrLf + "  IdValuta ,idsedecompetenza,idsedeamm"
        VariabiliComuni.sql += vbCrLf + " from "
        VariabiliComuni.sql += NomeContabilità & " P "
        VariabiliComuni.sql += vbCrLf + " where "
        VariabiliComuni.sql += vbCrLf + "   ("
        VariabiliComuni.sql += vbCrLf + "  p.idconto = " & F_ContoTransfers()
        VariabiliComuni.sql += vbCrLf + "   )"

        ' Each optional filter is appended only when set. The detail query below repeats the same
        ' conditions, so every detail row belongs to one of the groups found here.
        If Not IsNothing.IsNt(C_Progetto) Then
            VariabiliComuni.sql += vbCrLf + " and p.idprogettorendiconto=" & C_Progetto
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            VariabiliComuni.sql += vbCrLf + " and p.idsedecompetenza=" & C_Sede
        End If

        If Not IsNothing.IsNt(C_Valuta) Then
            VariabiliComuni.sql += vbCrLf + " and p.idValuta=" & C_Valuta
        End If

        ' Both dates give an inclusive BETWEEN range. An end date alone gives an upper bound built
        ' by MinoreStringaData. A start date alone adds no date condition.
        If Not IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then

            VariabiliComuni.sql += vbCrLf + " and ("
            VariabiliComuni.sql += vbCrLf + " p.datatransazione "
            VariabiliComuni.sql += vbCrLf + " between "
            VariabiliComuni.sql += StringaData(CDate(DataInizio.Text))
            VariabiliComuni.sql += vbCrLf + " and"
            VariabiliComuni.sql += StringaData(CDate(DataFine.Text))
            VariabiliComuni.sql += vbCrLf + "  )"

        Else

            If Not IsNothing.IsNt(DataFine.Text) Then
                VariabiliComuni.sql += vbCrLf + " and ("
                VariabiliComuni.sql += vbCrLf + " p.datatransazione "
                VariabiliComuni.sql += vbCrLf + " < " + MinoreStringaData(CDate(DataFine.Text))
                VariabiliComuni.sql += vbCrLf + "  )"

            End If

        End If


        ' Excludes every movement whose transaction number and office also carry an entry on
        ' either closing account, so closing transactions stay out of the export.
        VariabiliComuni.sql += vbCrLf + " and (NOT EXISTS"
        VariabiliComuni.sql += vbCrLf + " (SELECT  * FROM  " & NomeContabilità & " AS Z "
        VariabiliComuni.sql += vbCrLf + "  WHERE"
        VariabiliComuni.sql += vbCrLf + " Z.NumeroTransazione = P.NumeroTransazione"
        VariabiliComuni.sql += vbCrLf + " and Z.idsede = P.idsede"
        VariabiliComuni.sql += vbCrLf + " and ("
        VariabiliComuni.sql += vbCrLf + " Z.idconto = " & Id_contoChiusuraE()
        VariabiliComuni.sql += vbCrLf + " or"
        VariabiliComuni.sql += vbCrLf + " Z.idconto = " & Id_contoChiusuraP()

        ' The opening account is excluded as well, but only when a start date is given and it
        ' differs from F_DataEsercizio. A start on that date keeps opening transactions in.
        If Not IsNothing.IsNt(DataInizio.Text) AndAlso CDate(DataInizio.Text) <> F_DataEsercizio() Then

            VariabiliComuni.sql += vbCrLf + " or"
            VariabiliComuni.sql += vbCrLf + " Z.idconto = " & Id_contoApertura()

        End If

        ' Closes the OR group, the subquery and the NOT EXISTS bracket in one go.
        VariabiliComuni.sql += vbCrLf + " )))  "
        VariabiliComuni.sql += vbCrLf + " group by"
        VariabiliComuni.sql += vbCrLf + " IdValuta ,idsedecompetenza,idsedeamm"
        VariabiliComuni.sql += vbCrLf + " order by IdValuta ,idsedecompetenza,idsedeamm"

        ' Element 0 of each array is a zero placeholder. Combinations fill indexes 1 to the count,
        ' so index k refers to the same combination in all three arrays.
        VariabiliComuni.i = 0

        ReDim ArrComp(0)
        ReDim ArrField(0)
        ReDim ArrValuta(0)

        ArrField(0) = 0
        ArrComp(0) = 0
        ArrValuta(0) = 0

        With rrcd1

            .Open(VariabiliComuni.sql, cn, CursorTypeEnum.adOpenKeyset,
                  LockTypeEnum.adLockPessimistic)

            Do While Not .EOF

                VariabiliComuni.i = VariabiliComuni.i + 1

                ' All three arrays grow together by one slot per grouped row, keeping them
                ' parallel.
                ReDim Preserve ArrField(VariabiliComuni.i)
                ReDim Preserve ArrComp(VariabiliComuni.i)
                ReDim Preserve ArrValuta(VariabiliComuni.i)

                ArrComp(VariabiliComuni.i) = .Fields("idsedecompetenza").Value
                ArrField(VariabiliComuni.i) = .Fields("idsedeamm").Value
                ArrValuta(VariabiliComuni.i) = .Fields("IdValuta").Value

                .MoveNext()

            Loop

            .Close()
        End With

        ' Keeps the number of combinations, because VariabiliComuni.i is reused as the loop
        ' counter below.
        SecondoCiclo = VariabiliComuni.i

        MyXl.Application.Visible = True

        ' The same whole-sheet font reset is applied to the output sheet.
        FocusSheet("MovimentiConti")

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With

        ' Rig and Col are the shared row and column cursors. Row 3 holds the fixed headings of
        ' columns 1 to 9.
        Rig = 1
        Col = 1

        MyXl.Application.Cells(3, 1).Value = "Data Doc."
        MyXl.Application.Cells(3, 2).Value = "Nr. Doc."
        MyXl.Application.Cells(3, 3).Value = "Description"
        MyXl.Application.Cells(3, 4).Value = "Curr"
        MyXl.Application.Cells(3, 5).Value = "Amount In"
        MyXl.Application.Cells(3, 6).Value = "Amount Out"
        MyXl.Application.Cells(3, 7).Value = "Amount Converted"
        MyXl.Application.Cells(3, 8).Value = "Exchange Rate"
        MyXl.Application.Cells(3, 9).Value = "Project"

        ' Combination k gets three columns starting at 10 + (k - 1) * 3: for k = 1 that is columns
        ' 10 to 12, and for k = 2 columns 13 to 15. Row 4 names the competence and administering
        ' offices. Row 5 names the movement currency and, above the third column, the currency
        ' with id 1001.
        For VariabiliComuni.i = 1 To SecondoCiclo

            Col = 9 + (VariabiliComuni.i - 1) * 3
            Col += 1
            MyXl.Application.Cells(4, Col).Value = CaricaValore("elencosedi", "città", "idsede", ArrComp(VariabiliComuni.i))
            MyXl.Application.Cells(4, Col + 1).Value = CaricaValore("elencosedi", "città", "idsede", ArrField(VariabiliComuni.i))
            MyXl.Application.Cells(5, Col + 1).Value = CaricaValore("valute", "descrizione", "id", ArrValuta(VariabiliComuni.i))
            MyXl.Application.Cells(5, Col + 2).Value = CaricaValore("valute", "descrizione", "id", 1001)

            ' Builds a whole-column reference from Lettera for the third column of the block, then
            ' shades that column gray with a solid pattern.
            ApriDbSede.Stringa = Lettera(Col + 2) & ":" & Lettera(Col + 2)
            MyXl.Application.Columns(ApriDbSede.Stringa).Select()

            With MyXl.Application.Selection.Interior
                .ColorIndex = 15
                .Pattern = Microsoft.Office.Interop.Excel.Constants.xlSolid
            End With

        Next VariabiliComuni.i

        ' Detail query with the same filters and exclusions as the grouped query. Here
        ' eurodepositi is returned as eurodepositi minus europrelievi, so one value carries the
        ' net converted amount in both directions.
        VariabiliComuni.sql = "select "
        VariabiliComuni.sql += vbCrLf + " datatransazione, "
        VariabiliComuni.sql += vbCrLf + " importodepositi,IMPORTOPRELIEVI,"
        VariabiliComuni.sql += vbCrLf + " (eurodepositi-europrelievi) as eurodepositi,"
        VariabiliComuni.sql += vbCrLf + " description,"
        VariabiliComuni.sql += vbCrLf + " numerotransazione,"
        VariabiliComuni.sql += vbCrLf + " p.idsede,"
        VariabiliComuni.sql += vbCrLf + " IdValuta,"
        VariabiliComuni.sql += vbCrLf + " Idsedecompetenza,"
        VariabiliComuni.sql += vbCrLf + " Idsedeamm,"
        VariabiliComuni.sql += vbCrLf + " Idprogettorendiconto"
        VariabiliComuni.sql += vbCrLf + " from "
        VariabiliComuni.sql += NomeContabilità & " P "
        VariabiliComuni.sql += vbCrLf + " where "
        VariabiliComuni.sql += vbCrLf + "   ("
        VariabiliComuni.sql += vbCrLf + "  p.idconto = " & F_ContoTransfers()
        VariabiliComuni.sql += vbCrLf + "   )"

        If Not IsNothing.IsNt(C_Progetto) Then
            VariabiliComuni.sql += vbCrLf + " and p.idprogettorendiconto=" & C_Progetto
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            VariabiliComuni.sql += vbCrLf + " and p.idsedecompetenza=" & C_Sede
        End If

        If Not IsNothing.IsNt(C_Valuta) Then
            VariabiliComuni.sql += vbCrLf + " and p.idValuta=" & C_Valuta
        End If

        If Not IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then

            VariabiliComuni.sql += vbCrLf + " and ("
            VariabiliComuni.sql += vbCrLf + " p.datatransazione "
            VariabiliComuni.sql += vbCrLf + " between "
            VariabiliComuni.sql += StringaData(CDate(DataInizio.Text))
            VariabiliComuni.sql += vbCrLf + " and"
            VariabiliComuni.sql += StringaData(CDate(DataFine.Text))
            VariabiliComuni.sql += vbCrLf + "  )"

        Else

            If Not IsNothing.IsNt(DataFine.Text) Then
                VariabiliComuni.sql += vbCrLf + " and ("
                VariabiliComuni.sql += vbCrLf + " p.datatransazione "
                VariabiliComuni.sql += vbCrLf + " < " + MinoreStringaData(CDate(DataFine.Text))
                VariabiliComuni.sql += vbCrLf + "  )"

            End If

        End If

        VariabiliComuni.sql += vbCrLf + " and (NOT EXISTS"
        VariabiliComuni.sql += vbCrLf + " (SELECT  * FROM  " & NomeContabilità & " AS Z "
        VariabiliComuni.sql += vbCrLf + "  WHERE"
        VariabiliComuni.sql += vbCrLf + " Z.NumeroTransazione = P.NumeroTransazione"
        VariabiliComuni.sql += vbCrLf + " and Z.idsede = P.idsede"
        VariabiliComuni.sql += vbCrLf + " and ("
        VariabiliComuni.sql += vbCrLf + " Z.idconto = " & Id_contoChiusuraE()
        VariabiliComuni.sql += vbCrLf + " or"
        VariabiliComuni.sql += vbCrLf + " Z.idconto = " & Id_contoChiusuraP()

        If Not IsNothing.IsNt(DataInizio.Text) AndAlso CDate(DataInizio.Text) <> F_DataEsercizio() Then

            VariabiliComuni.sql += vbCrLf + " or"
            VariabiliComuni.sql += vbCrLf + " Z.idconto = " & Id_contoApertura()

        End If

        VariabiliComuni.sql += vbCrLf + " )))  "
        VariabiliComuni.sql += vbCrLf + " order by "
        VariabiliComuni.sql += vbCrLf + " datatransazione, "
        VariabiliComuni.sql += vbCrLf + " Idsedecompetenza,"
        VariabiliComuni.sql += vbCrLf + " Idsedeamm,"
        VariabiliComuni.sql += vbCrLf + " Idprogettorendiconto, "
        VariabiliComuni.sql += vbCrLf + " numerotransazione,"
        VariabiliComuni.sql += vbCrLf + " p.idsede,"
        VariabiliComuni.sql += vbCrLf + " IdValuta"

        ' Detail rows start at row 8, below the block headings in rows 4 and 5.
        Rig = 8

        With rrcd1

            .Open(VariabiliComuni.sql, cn, CursorTypeEnum.adOpenKeyset,
                  LockTypeEnum.adLockPessimistic)

            Do While Not .EOF


                MyXl.Application.Cells(Rig, 1).Value = .Fields("dataTransazione").Value
                MyXl.Application.Cells(Rig, 2).Value = .Fields("numerotransazione").Value & " " & CaricaValore("elencosedi", "città", "idsede", .Fields("idsede").Value)

                MyXl.Application.Cells(Rig, 3).Value = .Fields("Description").Value

                MyXl.Application.Cells(Rig, 4).Value = CaricaValore("valute", "descrizione", "id", .Fields("IdValuta").Value)

                ' Column 5 takes importoprelievi and column 6 importodepositi. The net converted
                ' amount is written with its sign flipped.
                MyXl.Application.Cells(Rig, 5).Value = .Fields("importoprelievi").Value
                MyXl.Application.Cells(Rig, 6).Value = .Fields("importodepositi").Value
                MyXl.Application.Cells(Rig, 7).Value = .Fields("eurodepositi").Value * -1
                ' The rate is the net original amount divided by the net converted amount, written
                ' only when that value is present. For example, depositi 1000, prelievi 0 and net
                ' 800 give 1.25.
                If Not IsNothing.IsNt(.Fields("eurodepositi").Value) Then MyXl.Application.Cells(Rig, 8).Value = (.Fields("importodepositi").Value - .Fields("importoprelievi").Value) / .Fields("eurodepositi").Value

                MyXl.Application.Cells(Rig, 9).Value = CaricaValore("progetti", "titolobreve", "id", .Fields("idprogettorendiconto").Value)

                ' Looks for the block whose competence office, administering office and currency
                ' all equal this row's values, then copies the three amounts there. Exit For stops
                ' at the first match, and because the grouped query yields each combination once,
                ' a row fills at most one block.
                For i = 1 To SecondoCiclo

                    Select Case ArrComp(i)
                        Case .Fields("idsedecompetenza").Value
                            Select Case ArrField(i)
                                Case .Fields("idsedeamm").Value

                                    Select Case ArrValuta(i)
                                        Case .Fields("IdValuta").Value

                                            Col = 9 + (i - 1) * 3
                                            Col += 1
                                            MyXl.Application.Cells(Rig, Col).Select()
                                            MyXl.Application.Cells(Rig, Col).Value = .Fields("importoprelievi").Value
                                            MyXl.Application.Cells(Rig, Col + 1).Value = .Fields("importodepositi").Value
                                            MyXl.Application.Cells(Rig, Col + 2).Value = .Fields("eurodepositi").Value * -1

                                            Exit For

                                    End Select

                            End Select

                    End Select

                Next i

                ' Returns the selection to column 1 before moving to the next output row.
                MyXl.Application.Cells(Rig, 1).Select()
                Rig += 1

                .MoveNext()
            Loop

            .Close()
        End With

        ' After the loop, Rig is one past the last data row, and adding two places the totals one
        ' row lower. With data in rows 8 to 12, Rig ends at 15 and each formula sums rows 8 to 13.
        ' Col = 9 is overwritten at once.
        Col = 9
        Rig += 2

        Col = 5
        ApriDbSede.Stringa = "=sum(" & Lettera(Col) & "8" & ":" & Lettera(Col) & Rig - 2 & ")"
        ' A string starting with = is stored by Excel as a formula, so the totals follow later
        ' edits of the sheet.
        MyXl.Application.Cells(Rig, Col).Value = ApriDbSede.Stringa

        Col = 6
        ApriDbSede.Stringa = "=sum(" & Lettera(Col) & "8" & ":" & Lettera(Col) & Rig - 2 & ")"
        MyXl.Application.Cells(Rig, Col).Value = ApriDbSede.Stringa

        Col = 7
        ApriDbSede.Stringa = "=sum(" & Lettera(Col) & "8" & ":" & Lettera(Col) & Rig - 2 & ")"
        MyXl.Application.Cells(Rig, Col).Value = ApriDbSede.Stringa

        ' Writes the same sums for all three columns of every combination block, using the same 10
        ' + (k - 1) * 3 start column.
        For i = 1 To SecondoCiclo

            Col = 9 + (i - 1) * 3
            Col += 1

            MyXl.Application.Cells(Rig, Col).Select()

            ApriDbSede.Stringa = "=sum(" & Lettera(Col) & "8" & ":" & Lettera(Col) & Rig - 2 & ")"
            MyXl.Application.Cells(Rig, Col).Value = ApriDbSede.Stringa

            ApriDbSede.Stringa = "=sum(" & Lettera(Col + 1) & "8" & ":" & Lettera(Col + 1) & Rig - 2 & ")"
            MyXl.Application.Cells(Rig, Col + 1).Value = ApriDbSede.Stringa

            ApriDbSede.Stringa = "=sum(" & Lettera(Col + 2) & "8" & ":" & Lettera(Col + 2) & Rig - 2 & ")"
            MyXl.Application.Cells(Rig, Col + 2).Value = ApriDbSede.Stringa

        Next i


        ' Selecting A9 before FreezePanes keeps rows 1 to 8, which hold the headings, in view
        ' while scrolling.
        xlSheet.Range("A9").Select()

        MyXl.Application.ActiveWindow.FreezePanes = True

        ' Hides Excel again before the workbook is saved under the form's name.
        MyXl.Application.Visible = False

        SalvaXls(Me.Name)

        Exit Sub

' Error handler: execution resumes at the statement after the one that failed, so a failed lookup
' or cell write is skipped and the export carries on.
lbl_errore:
        Resume Next
    End Sub

End Class
