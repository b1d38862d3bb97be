' Builds an Excel report of project ledger movements in the workbook held by MyXl, writing cell
' values and R1C1 formulas for Excel to evaluate. The first sheet, named by Stringa, is filled
' from the query already in TblInput. After a Yes/No prompt, the DettaglioMovimentiPatr sheet gets
' movements without a contact and then, below them, movements with a contact, each from a query
' built here from NomeContabilità, Id_Progetto and the DataInizio to DataFine range. Every part
' writes project heading rows 1 to 6 from the progetti table, column titles on row 7 and records
' from row 9, grouped under colored headings with page breaks and closed by SUM totals whose rows
' are kept in Rete for a grand total. The counters C (current row), PosizAutom (row just above the
' open group's sum range) and N_Conto (number of stored totals) carry state from one pass to the
' next, so the order of writes decides every formula offset.
Partial Module Per_excel_mastri

    ''' <summary>
    ''' Expects cn to be an open connection, TblInput to hold the first sheet's query, and MyXl and
    ''' xlSheet to point at the workbook. DateArray must reach index 19 and index N_Interim - 1.
    ''' Stringa names the first sheet, but it is passed ByRef and reused for formula text, so the
    ''' caller's variable ends up holding the last formula written. DataInizio and DataFine only
    ''' bound the DataReport filter of the two second-sheet queries.
    ''' </summary>
    Public Sub Crea_Excel_SelezioneOrigine(ByRef Stringa As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, Optional ByRef DataInizio As Date = #12:00:00 AM#, Optional ByRef DataFine As Date = #12:00:00 AM#)
        NumeroLivelli = 0

        Dim k As Short
        Dim W, c As Short
        Dim T As Integer
        ' Indices 0 to 500, one per stored group-total row; the cap on N_Conto keeps writes inside
        ' these 501 slots.
        Dim Rete(500) As Integer

        Dim rst As ADODB.Recordset
        Dim i, Tasto, PosizRettifica As Short
        Dim N_Conto, PosizAutom As Integer

        Dim Mese As Short

        Dim O1 As Decimal
        Dim codice As String
        Dim travels As String
        Dim Ld As String
        Dim Cella As String
        Dim c4, c5, n2 As Integer

        i = 0
        W = 0
        c4 = 0
        PosizRettifica = 0
        Tasto = 0
        k = 0
        n2 = 0
        PosizAutom = 0

        'prepara excel
        Mese = 0
        c5 = 0
        T = 0

        rst = New ADODB.Recordset
        ' Excel stays visible while the first sheet is written and is hidden only for the prompt
        ' before the second sheet.
        MyXl.Application.Visible = True

        ' The sheet must be focused before any write, because every write below goes through
        ' MyXl.Application.Cells, which addresses the active sheet.
        FocusSheet(Stringa)

        ' Selecting every cell and applying the font makes Times New Roman size 8 the base style;
        ' headings and totals override it cell by cell.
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

        Mese = 0

        W = 0

        rst = New ADODB.Recordset

        ' From here on any runtime error, such as a missing field or a failed cell write,
        ' resumes at the statement after the one that failed. The export therefore keeps going
        ' and leaves gaps instead of stopping. An error while the main recordset is closed, such
        ' as a failed query, ends the export instead. The handler sits after Exit Sub, so normal
        ' flow never reaches it.
        On Error GoTo ConvertiMouse
        With rst
            .let_activeconnection(cn)
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .cursorlocation = ADODB.CursorLocationEnum.adUseClient

            ' Fields are read below both by position (0 to 10 and 15) and by name (Amount, SezIva,
            ' tipoiva, NumeroFattura, NumerofatturaAcquisto, idsede, idorigine), so the query in
            ' TblInput must supply those columns in that shape.
            .Open(TblInput)
        End With

        Codice = ""
        travels = ""
        Ld = ""
        C = 0

        'apre progetto
        Dim Valore As String

        ' Id_Progetto is concatenated into the SQL text. rrcd0 is shared at module level, so it is
        ' closed again once the heading rows are written.
        tblinput1 = "Select * from progetti where id = " & Id_Progetto
        rrcd0.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd0.MoveFirst()
        Valore = rrcd0.Fields("number").Value


        ' apre query principale


        If IsNt(rrcd0.Fields("projectlocation").Value) = False Then
            MyXl.Application.Cells.Item(1, 2).Value = "Project Location :"
            MyXl.Application.Cells.Item(1, 3).Value = rrcd0.Fields("projectlocation").Value

        End If
        If IsNt(rrcd0.Fields("kindofproject").Value) = False Then
            MyXl.Application.Cells.Item(2, 2).Value = "Kind of Project"
            MyXl.Application.Cells.Item(2, 3).Value = rrcd0.Fields("kindofproject").Value
        End If
        If IsNt(rrcd0.Fields("number").Value) = False Then
            MyXl.Application.Cells.Item(4, 2).Value = "Project Number:"
            MyXl.Application.Cells.Item(4, 3).Value = rrcd0.Fields("number").Value
        End If
        ' Row 5 carries the project period from DateArray(17) to DateArray(18), with an extension
        ' note in column 6 only when DateArray(19) differs from DateArray(18).
        MyXl.Application.Cells.Item(5, 2).Value = "Project Duration: From" & DateArray(17) & " to " & DateArray(18)
        If DateArray(18) <> DateArray(19) Then MyXl.Application.Cells.Item(5, 6).Value = "Extention to  " & DateArray(19)

        ' The reporting period defaults to DateArray(17) through DateArray(N_Interim - 1). The two
        ' IsLd checks below overwrite the same cell with the DataInizio and DataFine text of the
        ' matching budget form, and the later check wins if both hold.
        MyXl.Application.Cells.Item(5, 8).Value = "Reporting period: From " & DateArray(17) & " to " & DateArray(N_Interim - 1)

        If TreatForms.IsLd("gestione_budgettabun") Then
        End If

        If IsLd("Gestione_BudgetReportAndSAL") Then
            MyXl.Application.Cells.Item(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & Gestione_BudgetReportAndSAL.DataFine.Text
        End If
        If IsLd("Gestione_BudgetReportAndSALExtra") Then
            MyXl.Application.Cells.Item(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & Gestione_BudgetReportAndSALExtra.DataFine.Text
        End If
        If IsNt(N_revisione) = False Then MyXl.Application.Cells.Item(6, 2).Value = "Revision of Budget Nr. " & N_revisione

        rrcd0.Close()

        T = 0


        Dim c2 As Short

        ' Row 7 titles: fields 1 to 5 go to columns 1 to 5, then fields 6 to Fields.Count - 8
        ' follow. How many titles come before the fixed ones therefore depends on the query's
        ' column count, while the record rows use fixed column positions.
        For W = 1 To 4
            T = T + 1
            MyXl.Application.Cells.Item(7, T).Font.Bold = True
            MyXl.Application.Cells.Item(7, T).Value = rst.Fields(W).Name

        Next W

        For W = 5 To 5
            T = T + 1
            MyXl.Application.Cells.Item(7, T).Font.Bold = True
            MyXl.Application.Cells.Item(7, T).Value = rst.Fields(W).Name
        Next W


        ' For example, with 20 fields c2 is 12, giving titles for fields 6 to 12 in columns 6 to
        ' 12.
        c2 = rst.Fields.Count - 8

        For W = 6 To c2
            T = T + 1
            MyXl.Application.Cells.Item(7, T).Font.Bold = True
            MyXl.Application.Cells.Item(7, T).Value = rst.Fields(W).Name
        Next W
        ' T is not advanced first, so Progr. replaces the title just written for field c2.
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Progr."
        ' W is set to 9, so the next title is field 9's name, whichever column the loop above
        ' ended on.
        W = 9
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = rst.Fields(W).Name
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        ' The currency description comes from the valute row for Id_Valuta, the same lookup that
        ' fills the Currency label in row 5.
        MyXl.Application.Cells.Item(7, T).Value = "Progr. in " & CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", Id_Valuta)
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Exchange Rate"
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Sez.Iva"
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Tipo"
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Prot."
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Nr. Fattura"
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Data Fatt."
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Origine"
        MyXl.Application.Cells.Item(5, 7).Font.Bold = True
        MyXl.Application.Cells.Item(5, 7).Value = "Currency : " & CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", Id_Valuta)
        T = 0
        ' C is raised at the top of each pass, so starting at 8 puts the first record on row 9.
        ' The first-group branch then moves it below its heading.
        C = 8
        N_Conto = 0

        Dim rst00 As ADODB.Recordset

        ' Each pass writes one record. When field 2 changes, the previous group is first closed
        ' with a total and a new heading is opened.
        While Not rst.EOF
            ' rst00 refers to the same recordset object as rst, so its fields are those of the
            ' current row; it only feeds the partitadoppia lookups.
            rst00 = rst
            C = C + 1

            ' Worked example: PosizAutom is 8, the heading is on row 9 and data is on rows 10 to
            ' 12. When the fourth record has a new field 2, C is 13 and k is 13 - 8 = 5. The total
            ' lands on row 14 as =SUM(R[-5]C:R[-1]C), covering rows 9 to 13, where the heading and
            ' the blank row 13 add nothing. PosizAutom becomes 14, the next heading goes to row 16
            ' and data resumes on row 17.
            If (IsNt(Codice) = False) And Codice <> rst.Fields(2).Value Then
                k = (C - PosizAutom)


                Stringa = "=SUM(R[-" & k & "]C:R[-1]C)"
                C = C + 1

                ' N_Conto stops growing at 500, so any later totals overwrite Rete(500) instead of
                ' indexing past the array.
                Rete(N_Conto) = C


                If N_Conto < 500 Then N_Conto = N_Conto + 1

                ' Group totals sit in columns 9 and 11, labelled Total in column 6.
                MyXl.Application.Cells.Item(C, 6).Value = "Total"
                MyXl.Application.Cells.Item(C, 6).Font.Bold = True
                MyXl.Application.Cells.Item(C, 9).Value = Stringa
                MyXl.Application.Cells.Item(C, 9).Font.Bold = True

                MyXl.Application.Cells.Item(C, 11).Value = Stringa
                MyXl.Application.Cells.Item(C, 11).Font.Bold = True

                PosizAutom = C
                C = C + 2

                ' Each heading cell in columns 1 to 11 is selected in turn, because the With
                ' blocks style the Selection.
                For W = 1 To 11
                    MyXl.Application.Cells.Item(C, W).Select
                    MyXl.Application.Cells.Item(C, W).Font.Bold = True

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 12
                    End With

                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With


                Next

                MyXl.Application.Cells.Item(C, 1).Select
                ' A horizontal page break above each new heading starts every group after the
                ' first on a new printed page.
                MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(MyXl.Application.ActiveCell)
                Codice = rst.Fields(2).Value

                MyXl.Application.Cells.Item(C, 1).Value = rst.Fields(1).Value
                MyXl.Application.Cells.Item(C, 1).Font.Bold = True


                MyXl.Application.Cells.Item(C, 5).Value = "Budget Item"
                MyXl.Application.Cells.Item(C, 5).Font.Bold = True
                ' The heading text joins field 1 and field 0, while group identity is field 2,
                ' kept in Codice.
                MyXl.Application.Cells.Item(C, 6).Value = rst.Fields(1).Value & " " & rst.Fields(0).Value
                MyXl.Application.Cells.Item(C, 6).Font.Bold = True

                C = C + 1
            End If

            ' This branch sets up the first group: it fixes PosizAutom at 8 and the heading at row
            ' 9, so the first record's data goes to row 10. Afterwards Codice holds that record's
            ' field 2.
            If IsNt(Codice) Then

                PosizAutom = 8
                C = 9

                For W = 1 To 11
                    MyXl.Application.Cells.Item(C, W).Select
                    MyXl.Application.Cells.Item(C, W).Font.Bold = True

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 12
                    End With

                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With
                Next

                Codice = rst.Fields(2).Value
                MyXl.Application.Cells.Item(C, 1).Value = rst.Fields(1).Value
                MyXl.Application.Cells.Item(C, 1).Font.Bold = True
                MyXl.Application.Cells.Item(C, 5).Value = "Budget Item"
                MyXl.Application.Cells.Item(C, 5).Font.Bold = True
                MyXl.Application.Cells.Item(C, 6).Value = rst.Fields(1).Value & " " & rst.Fields(0).Value
                MyXl.Application.Cells.Item(C, 6).Font.Bold = True

                C = C + 1

            End If
            MyXl.Application.Cells.Item(C, 1).Select


            T = 0
            ' Record columns: fields 1 to 8 in columns 1 to 8, Amount in 9 with its running total
            ' in 10, field 10 in 11 with its running total in 12, and the exchange rate in 13.
            ' SezIva, tipoiva, the two invoice numbers and field 15 fill 14 to 18, and the lookups
            ' fill 19 to 21.
            For W = 1 To 5
                T = T + 1
                MyXl.Application.Cells.Item(C, T).Value = rst.Fields(W).Value

                If W = 5 Then
                    ' Column 5 gets field 5 followed by the città of the elencosedi row whose
                    ' Idsede matches the record's idsede.
                    MyXl.Application.Cells.Item(C, T).Value = rst.Fields(W).Value & " " & CaricaValoriControlli.CaricaValore("elencosedi", "città", "Idsede", rst.Fields("idsede").Value)
                    i = i + 1
                End If
            Next


            For W = 6 To 8
                T = T + 1
                MyXl.Application.Cells.Item(C, T).Value = rst.Fields(W).Value
            Next

            T = T + 1

            'amount
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("Amount").Value


            'converted amount
            T = T + 1

            'Converted
            MyXl.Application.Cells.Item(C, T).Font.Bold = True
            MyXl.Application.Cells.Item(C, T).Interior.ColorIndex = 34

            ' =R[-1]C+RC[-1] adds the cell above to the amount on its left, giving a running
            ' balance. It restarts in each group because the row above a group's first record is
            ' its heading, whose columns 10 and 12 stay empty. For amounts 100 and -30 the column
            ' reads 100, then 70.
            Stringa = "=R[-1]C+RC[-1]"

            MyXl.Application.Cells.Item(C, T).Value = Stringa

            W = 10
            T = T + 1

            MyXl.Application.Cells.Item(C, T).Value = rst.Fields(W).Value
            T = T + 1

            Stringa = "=R[-1]C+RC[-1]"
            MyXl.Application.Cells.Item(C, T).Value = Stringa


            MyXl.Application.Cells.Item(C, T).Font.Bold = True
            MyXl.Application.Cells.Item(C, T).Interior.ColorIndex = 34


            T = T + 1
            ' The rate =RC[-4]/RC[-2] divides Amount (column 9) by field 10 (column 11), for
            ' example 200 / 100 = 2. When IsNt holds for column 11's value, which would leave the
            ' formula dividing by an empty cell, or for column 9's value, the cell gets 1 instead.
            If IsNt(MyXl.Application.Cells.Item(C, T - 2).Value) = False Then
                Stringa = "=RC[-4]/RC[-2]"
            Else
                Stringa = "1"
            End If
            If IsNt(MyXl.Application.Cells.Item(C, T - 4).Value) Then Stringa = "1"

            MyXl.Application.Cells.Item(C, T).Value = Stringa
            MyXl.Application.Cells.Item(C, T).Font.Bold = True


            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("SezIva").Value
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("tipoiva").Value
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("NumeroFattura").Value
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("NumerofatturaAcquisto").Value
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields(15).Value

            ' Only the first matching partitadoppia row is used. The column advances even when
            ' nothing matches, so the next lookup's values keep their columns.
            rrcd5.Open("select * from partitadoppia where numerotransazione =" & rst00.Fields(5).Value & " and idsede =" & rst00.Fields("idsede").Value, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            T = T + 1

            If rrcd5.EOF = False Then

                MyXl.Application.Cells.Item(C, T).Value = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", rrcd5.Fields("idprogettorendiconto").Value)

            End If
            rrcd5.Close()

            ' The second lookup follows the record's idorigine to partitadoppia.idtransazione.
            ' Only when a row exists do columns 20 and 21 get the account (Contoreport and
            ' nomeconto joined by a space) and the project's short title.
            sql = "select * from partitadoppia where idtransazione =" & rst00.Fields("idorigine").Value
            rrcd5.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd5.EOF = False Then
                T = T + 1

                MyXl.Application.Cells.Item(C, T).Value = CaricaValoriControlli.CaricaValore("conti", "Contoreport + ' ' + nomeconto", "idconto", rrcd5.Fields("idconto").Value)
                T = T + 1
                MyXl.Application.Cells.Item(C, T).Value = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", rrcd5.Fields("idprogettorendiconto").Value)

            End If
            rrcd5.Close()

            ' Dropping the alias leaves rst open on the current row; only MoveNext advances the
            ' loop.
            rst00 = Nothing
            O1 = 0

            rst.MoveNext()

        End While


        ' Closes the last group the same way as a break inside the loop. With an empty recordset
        ' the loop never runs, so C is 8, PosizAutom is 0 and k is 8, and the total on row 9 sums
        ' rows 1 to 8 of columns 9 and 11, which hold only title text or nothing.
        k = (C - PosizAutom)
        Stringa = "=SUM(R[-" & k & "]C:R[-1]C)"
        C = C + 1
        Rete(N_Conto) = C
        If N_Conto < 500 Then N_Conto = N_Conto + 1

        MyXl.Application.Cells.Item(C, 6).Value = "Total"
        MyXl.Application.Cells.Item(C, 6).Font.Bold = True

        MyXl.Application.Cells.Item(C, 9).Value = Stringa
        MyXl.Application.Cells.Item(C, 9).Font.Bold = True

        MyXl.Application.Cells.Item(C, 11).Value = Stringa
        MyXl.Application.Cells.Item(C, 11).Font.Bold = True

        ' The grand total goes two rows below the last group total and adds each stored total by
        ' relative reference. For example, totals on rows 14 and 20 give =(R[-8]C)+(R[-2]C) on row
        ' 22. Index 0 is handled by its own one-pass loop because its term has no leading plus
        ' sign. The next loop appends +(R[-k]C) for each later Rete entry for which IsNt is False.
        C = C + 2
        k = 2
        Stringa = "="
        For i = 0 To 0
            If IsNt(Rete(i)) Then Exit For
            k = (C - Rete(i))
            Stringa = Stringa & "(R[-" & k & "]C)"
        Next i
        For i = 1 To N_Conto
            If IsNt(Rete(i)) = False Then
                k = (C - Rete(i))
                Stringa = Stringa & "+(R[-" & k & "]C)"
            End If
        Next i

        MyXl.Application.Cells.Item(C, 6).Value = "Total"
        MyXl.Application.Cells.Item(C, 6).Font.Bold = True
        MyXl.Application.Cells.Item(C, 9).Value = Stringa
        MyXl.Application.Cells.Item(C, 9).Font.Bold = True

        MyXl.Application.Cells.Item(C, 11).Value = Stringa
        MyXl.Application.Cells.Item(C, 11).Font.Bold = True

        c4 = 1

        ' Grand-total styling across columns 1 to 11: palette fill 41, font color index 2, size
        ' 14.
        While c4 <= 11

            MyXl.Application.Cells.Item(C, c4).Interior.ColorIndex = 41

            MyXl.Application.Cells.Item(C, c4).Font.ColorIndex = 2
            MyXl.Application.Cells.Item(C, c4).Font.Size = 14
            c4 = c4 + 1

        End While

        ' rst is closed before the prompt, so an error from here until the next Open reaches the
        ' handler with rst closed and ends the export.
        rst.Close()

        ' Excel is hidden while the MsgBox asks whether to go on; No ends the export with only the
        ' first sheet written.
        MyXl.Application.Visible = False

        If MsgBox(S_AskFinanceToo(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub

        MyXl.Application.Visible = True
        'secondo foglio: dettaglio movimenti


        NomeTabella = "DettaglioMovimentiPatr"


        'prepara excel


        i = 0
        ' Every counter and group key is reset, because the second sheet reuses them from row 8
        ' onward.
        W = 0
        c4 = 0
        PosizRettifica = 0
        Tasto = 0
        k = 0
        n2 = 0
        PosizAutom = 0
        Mese = 0
        c5 = 0
        T = 0

        Codice = ""
        travels = ""
        Ld = ""
        Cella = ""


        C = 0

        ' Second-sheet query over the ledger table named by NomeContabilità, joined to Conti and
        ' valute. By position the fields are 0 idprogetto, 1 Conto, 2 Budget Item, 3 Data Mov, 4
        ' Data Report, 5 N Trans, 6 Description, 7 Ref_Nr, 8 Currency, 9 Amount, 10 Converted, 11
        ' to 15 the VAT and invoice fields, and 16 idsede; the loop relies on these positions.
        TblInput = "Select "

        TblInput += " Conti.idprogetto,"

        TblInput += " Conti.NomeConto As Conto,"

        TblInput += " Conti.ContoReport As [Budget Item],"

        TblInput += NomeContabilità & ".DataTransazione as [Data Mov],"

        TblInput += NomeContabilità & ".DataReport as [Data Report],"

        TblInput += NomeContabilità & ".NumeroTransazione as [N Trans],"

        TblInput += NomeContabilità & ".Description,"

        TblInput += NomeContabilità & ".Ref_Nr,"

        TblInput += " valute.descrizione as Currency,"

        ' Amount is deposits minus withdrawals and Converted is DareRendiconto minus
        ' AvereRendiconto, so either can be negative; a deposit of 0 and a withdrawal of 50 gives
        ' -50.
        TblInput += NomeContabilità & ".ImportoDepositi- " & NomeContabilità & ".ImportoPrelievi AS Amount,"

        TblInput += NomeContabilità & ".DareRendiconto- " & NomeContabilità & ".AvereRendiconto AS [Converted],"

        TblInput += NomeContabilità & ".SezIva,"

        TblInput += NomeContabilità & ".TipoIva, "

        TblInput += NomeContabilità & ".NumeroFattura,"
        TblInput += NomeContabilità & ".NumerofatturaAcquisto, "
        TblInput += NomeContabilità & ".DataFattura,"

        TblInput += NomeContabilità & ".idsede "

        TblInput += " FROM "
        TblInput += NomeContabilità & ""
        TblInput += " INNER JOIN Conti "
        TblInput += " ON Conti.IdConto= " & NomeContabilità & ".IDConto"
        TblInput += " INNER JOIN valute "
        TblInput += " ON valute.Id= " & NomeContabilità & ".IDValuta"
        ' Keeps accounts whose idmastro is not 4, DataReport within DataInizio to DataFine
        ' inclusive, and rows assigned to Id_Progetto. It excludes rows with Idcontatto>0, which
        ' the third query takes instead. Under SQL's three-valued logic, a row whose Idcontatto is
        ' NULL satisfies neither condition and appears in neither part.
        TblInput += " WHERE not conti.idmastro = 4 and "
        TblInput += " ( " & NomeContabilità & ".DataReport"
        TblInput += " Between "
        ' The date literal is built from Year, Month and Day joined by hyphens, without zero
        ' padding, and converted with CONVERT style 102.
        TblInput += " CONVERT(DATETIME, '" & Year(DataInizio) & "-" & Month(DataInizio) & "-" & Day(DataInizio) & "', 102)"
        TblInput += " And"
        TblInput += " CONVERT(DATETIME, '" & Year(DataFine) & "-" & Month(DataFine) & "-" & Day(DataFine) & "', 102)"

        TblInput += " )"
        TblInput += " And"
        TblInput += " (("
        TblInput += " " & NomeContabilità & ".IdProgettorendiconto)=" & Id_Progetto

        TblInput += " )"
        TblInput += " And"
        TblInput += " not ("
        TblInput += " " & NomeContabilità & ".Idcontatto>0"
        TblInput += " )"
        ' NOT EXISTS drops every row of a transaction (same NumeroTransazione and idsede) when any
        ' of its rows posts to an account id returned by Id_contoApertura, Id_contoChiusuraP or
        ' Id_contoChiusuraE.
        TblInput += " and (NOT EXISTS"
        TblInput += " (SELECT  * FROM   " & NomeContabilità & " AS B "
        TblInput += "  WHERE"
        TblInput += " B.NumeroTransazione =  " & NomeContabilità & ".NumeroTransazione"

        TblInput += " and B.idsede =  " & NomeContabilità & ".idsede"
        TblInput += " and ("
        TblInput += " b.idconto = " & Id_contoApertura()
        TblInput += " or"
        TblInput += " b.idconto = " & Id_contoChiusuraP()
        TblInput += " or"
        TblInput += " b.idconto = " & Id_contoChiusuraE()
        TblInput += " )))"
        ' The ordering keeps each budget item's rows, and within it each currency's rows, next to
        ' each other; the loop breaks on changes of field 2 and Currency, so the same item would
        ' otherwise split into several groups.
        TblInput += " ORDER BY"
        TblInput += " conti.idprogetto desc, Conti.ContoReport,"
        TblInput += " valute.descrizione,"
        TblInput += NomeContabilità & ".DataReport,"
        TblInput += NomeContabilità & ".NumeroTransazione,"
        TblInput += NomeContabilità & ".idsede,"
        TblInput += NomeContabilità & ".Ref_Nr,"
        TblInput += NomeContabilità & ".Description"


        'gestione header principale:


        MyXl.Application.Visible = True


        ' Stringa is reused to carry the sheet name, and FocusSheet makes that sheet active before
        ' the shared Cells writes.
        Stringa = NomeTabella
        FocusSheet(Stringa)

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


        Mese = 0

        W = 0

        'apre progetto
        tblinput1 = "Select * from progetti where id = " & Id_Progetto
        ' The same project heading rows 1 to 6 are written again on this sheet from a fresh read
        ' of progetti.
        rrcd0.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        rrcd0.MoveFirst()
        Valore = rrcd0.Fields("number").Value


        ' apre query principale


        If IsNt(rrcd0.Fields("projectlocation").Value) = False Then


            MyXl.Application.Cells.Item(1, 2).Value = "Project Location :"
            MyXl.Application.Cells.Item(1, 3).Value = rrcd0.Fields("projectlocation").Value

        End If
        If IsNt(rrcd0.Fields("kindofproject").Value) = False Then

            MyXl.Application.Cells.Item(2, 2).Value = "Kind of Project"
            MyXl.Application.Cells.Item(2, 3).Value = rrcd0.Fields("kindofproject").Value
        End If
        If IsNt(rrcd0.Fields("number").Value) = False Then

            MyXl.Application.Cells.Item(4, 2).Value = "Project Number:"
            MyXl.Application.Cells.Item(4, 3).Value = rrcd0.Fields("number").Value
        End If

        MyXl.Application.Cells.Item(5, 2).Value = "Project Duration: From" & DateArray(17) & " to " & DateArray(18)
        If DateArray(18) <> DateArray(19) Then MyXl.Application.Cells.Item(5, 6).Value = "Extention to  " & DateArray(19)

        MyXl.Application.Cells.Item(5, 8).Value = "Reporting period: From " & DateArray(17) & " to " & DateArray(N_Interim - 1)
        If TreatForms.IsLd("gestione_budgettabun") Then
        End If
        If IsLd("Gestione_BudgetReportAndSAL") Then
            MyXl.Application.Cells.Item(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & Gestione_BudgetReportAndSAL.DataFine.Text
        End If
        If IsLd("Gestione_BudgetReportAndSALExtra") Then
            MyXl.Application.Cells.Item(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & Gestione_BudgetReportAndSALExtra.DataFine.Text
        End If
        If IsNt(N_revisione) = False Then MyXl.Application.Cells.Item(6, 2).Value = "Revision of Budget Nr. " & N_revisione


        rrcd0.Close()


        rst = New ADODB.Recordset

        ' rst is a new Recordset object here, so the handler's closed-state check now applies to
        ' this query.
        On Error GoTo ConvertiMouse
        With rst
            .let_activeconnection(cn)
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .cursorlocation = ADODB.CursorLocationEnum.adUseClient

            .Open(TblInput)

        End With


        T = 0

        ' Titles are field names 1 to 9 in columns 1 to 9 and Converted in 10. Progr. in, Exchange
        ' Rate, the VAT and invoice titles and Origine follow in columns 11 to 18.
        For W = 1 To 9
            T = T + 1
            MyXl.Application.Cells.Item(7, T).Font.Bold = True

            MyXl.Application.Cells.Item(7, T).Value = rst.Fields(W).Name
        Next W
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        W = 10
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = rst.Fields(W).Name

        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Progr. in " & CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", Id_Valuta)
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Exchange Rate"

        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Sez.Iva"
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Tipo"
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Prot."
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Nr. Fattura"
        T = T + 1
        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Data Fatt."
        T = T + 1

        MyXl.Application.Cells.Item(7, T).Font.Bold = True
        MyXl.Application.Cells.Item(7, T).Value = "Origine"
        ' Column 11's title, written above as Progr. in plus the currency, is replaced by the bare
        ' currency description.
        MyXl.Application.Cells.Item(7, 11).Font.Bold = True
        MyXl.Application.Cells.Item(7, 11).Value = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", Id_Valuta)
        MyXl.Application.Cells.Item(5, 7).Font.Bold = True
        MyXl.Application.Cells.Item(5, 7).Value = "Currency : " & CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", Id_Valuta)
        T = 0
        ' As on the first sheet, the first record ends up on row 10, below the heading that the
        ' first-group branch puts on row 9.
        C = 8
        N_Conto = 0

        ' Clears the first sheet's total rows, so the grand-total builders never see stale entries
        ' from it.
        For i = 0 To 500
            Rete(i) = 0
        Next

        While Not rst.EOF
            rst00 = rst
            C = C + 1

            If (IsNt(Codice) = False) And Codice <> rst.Fields(2).Value Then

                k = (C - PosizAutom)
                Stringa = "=SUM(R[-" & k & "]C:R[-1]C)"
                C = C + 1

                Rete(N_Conto) = C

                If N_Conto < 500 Then N_Conto = N_Conto + 1

                MyXl.Application.Cells.Item(C, 6).Value = "Total"
                MyXl.Application.Cells.Item(C, 6).Font.Bold = True
                MyXl.Application.Cells.Item(C, 9).Value = Stringa
                MyXl.Application.Cells.Item(C, 9).Font.Bold = True

                ' Column 11 holds running totals, so its group total sums column 10 (Converted)
                ' through C[-1]. For Converted values 100 and -30 the running column reads 100 and
                ' 70; the SUM over column 10 gives 70, while a SUM over column 11 itself would
                ' give 170.
                MyXl.Application.Cells.Item(C, 11).Value = "=SUM(R[-" & k & "]C[-1]:R[-1]C[-1])"
                MyXl.Application.Cells.Item(C, 11).Font.Bold = True

                PosizAutom = C

                C = C + 2

                For W = 1 To 11
                    MyXl.Application.Cells.Item(C, W).Select
                    MyXl.Application.Cells.Item(C, W).Font.Bold = True

                    With MyXl.Application.Selection.Font

                        .NAME = "Times New Roman"
                        .Size = 12
                    End With

                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With
                Next

                MyXl.Application.Cells.Item(C, 1).Select
                MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(MyXl.Application.ActiveCell)
                Codice = rst.Fields(2).Value
                ' Cella records the currency of the open group so that a currency change can close
                ' the group too.
                Cella = rst.Fields("Currency").Value
                MyXl.Application.Cells.Item(C, 1).Value = rst.Fields(1).Value
                MyXl.Application.Cells.Item(C, 1).Font.Bold = True

                MyXl.Application.Cells.Item(C, 5).Value = "Budget Item"
                MyXl.Application.Cells.Item(C, 5).Font.Bold = True
                MyXl.Application.Cells.Item(C, 6).Value = rst.Fields(1).Value & " " & rst.Fields(0).Value
                MyXl.Application.Cells.Item(C, 6).Font.Bold = True

                C = C + 1

            End If

            If IsNt(Codice) Then

                PosizAutom = 8
                C = 9

                For W = 1 To 11
                    MyXl.Application.Cells.Item(C, W).Select
                    MyXl.Application.Cells.Item(C, W).Font.Bold = True

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 12
                    End With

                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With
                Next

                Codice = rst.Fields(2).Value
                Cella = rst.Fields("Currency").Value
                MyXl.Application.Cells.Item(C, 1).Value = rst.Fields(1).Value
                MyXl.Application.Cells.Item(C, 1).Font.Bold = True
                MyXl.Application.Cells.Item(C, 5).Value = "Budget Item"
                MyXl.Application.Cells.Item(C, 5).Font.Bold = True
                MyXl.Application.Cells.Item(C, 6).Value = rst.Fields(1).Value & " " & rst.Fields(0).Value
                MyXl.Application.Cells.Item(C, 6).Font.Bold = True

                C = C + 1

            End If

            ' A currency change within the same budget item closes the group with the same total
            ' layout and opens a new heading. The budget-item branch above also refreshes Cella,
            ' so a record that changes both item and currency produces a single total.
            If (IsNt(Cella) = False) And Cella <> rst.Fields("Currency").Value Then
                k = (C - PosizAutom)
                Stringa = "=SUM(R[-" & k & "]C:R[-1]C)"
                C = C + 1

                Rete(N_Conto) = C


                If N_Conto < 500 Then N_Conto = N_Conto + 1

                MyXl.Application.Cells.Item(C, 6).Value = "Total"
                MyXl.Application.Cells.Item(C, 6).Font.Bold = True
                MyXl.Application.Cells.Item(C, 9).Value = Stringa
                MyXl.Application.Cells.Item(C, 9).Font.Bold = True

                MyXl.Application.Cells.Item(C, 11).Value = "=SUM(R[-" & k & "]C[-1]:R[-1]C[-1])"
                MyXl.Application.Cells.Item(C, 11).Font.Bold = True

                PosizAutom = C
                C = C + 2

                For W = 1 To 11
                    MyXl.Application.Cells.Item(C, W).Select
                    MyXl.Application.Cells.Item(C, W).Font.Bold = True

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 12
                    End With

                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With


                Next

                MyXl.Application.Cells.Item(C, 1).Select
                MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(MyXl.Application.ActiveCell)
                Codice = rst.Fields(2).Value
                Cella = rst.Fields("Currency").Value
                MyXl.Application.Cells.Item(C, 1).Value = rst.Fields(1).Value
                MyXl.Application.Cells.Item(C, 1).Font.Bold = True


                MyXl.Application.Cells.Item(C, 5).Value = "Budget Item"
                MyXl.Application.Cells.Item(C, 5).Font.Bold = True
                MyXl.Application.Cells.Item(C, 6).Value = rst.Fields(1).Value & " " & rst.Fields(0).Value
                MyXl.Application.Cells.Item(C, 6).Font.Bold = True


                C = C + 1

            End If
            MyXl.Application.Cells.Item(C, 1).Select
            MyXl.Application.Cells.Item(C, 1).Select

            T = 0
            ' Record columns here: fields 1 to 9 in columns 1 to 9 (Amount in 9), Converted in 10,
            ' its running total in 11 and the exchange rate in 12. SezIva, tipoiva, the invoice
            ' numbers and DataFattura fill 13 to 17, and the lookup fills 18.
            For W = 1 To 9
                T = T + 1

                MyXl.Application.Cells.Item(C, T).Value = rst.Fields(W).Value
            Next

            W = 10
            T = T + 1

            MyXl.Application.Cells.Item(C, T).Value = rst.Fields(W).Value
            T = T + 1

            Stringa = "=R[-1]C+RC[-1]"


            MyXl.Application.Cells.Item(C, T).Value = Stringa
            MyXl.Application.Cells.Item(C, T).Font.Bold = True
            MyXl.Application.Cells.Item(C, T).Interior.ColorIndex = 34

            T = T + 1
            ' =RC[-3]/RC[-2] divides Amount (column 9) by Converted (column 10). The cell gets 1
            ' instead when IsNt holds for column 10's value or for column 8's, the Currency.
            If IsNt(MyXl.Application.Cells.Item(C, T - 2).Value) = False Then
                Stringa = "=RC[-3]/RC[-2]"
            Else
                Stringa = "1"
            End If
            If IsNt(MyXl.Application.Cells.Item(C, T - 4).Value) Then Stringa = "1"


            MyXl.Application.Cells.Item(C, T).Value = Stringa
            MyXl.Application.Cells.Item(C, T).Font.Bold = True


            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("SezIva").Value
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("tipoiva").Value
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("NumeroFattura").Value
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("NumerofatturaAcquisto").Value
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("DataFattura").Value
            ' Unlike the first sheet, the column advances only when a partitadoppia row matches,
            ' so column 18 stays empty otherwise.
            rrcd5.Open("select * from partitadoppia where numerotransazione =" & rst00.Fields("N Trans").Value & " and idsede =" & rst00.Fields("idsede").Value, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd5.EOF = False Then
                T = T + 1

                MyXl.Application.Cells.Item(C, T).Value = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", rrcd5.Fields("idprogettorendiconto").Value)

            End If
            rrcd5.Close()

            rst00 = Nothing
            O1 = 0

            rst.MoveNext()
        End While


        ' Closes the last group of this part. No grand total follows here; the contact rows
        ' continue below on the same sheet.
        k = (C - PosizAutom)
        Stringa = "=SUM(R[-" & k & "]C:R[-1]C)"
        C = C + 1
        Rete(N_Conto) = C
        If N_Conto < 500 Then N_Conto = N_Conto + 1

        MyXl.Application.Cells.Item(C, 6).Value = "Total"
        MyXl.Application.Cells.Item(C, 6).Font.Bold = True

        MyXl.Application.Cells.Item(C, 9).Value = Stringa
        MyXl.Application.Cells.Item(C, 9).Font.Bold = True

        MyXl.Application.Cells.Item(C, 11).Value = "=SUM(R[-" & k & "]C[-1]:R[-1]C[-1])"
        MyXl.Application.Cells.Item(C, 11).Font.Bold = True

        rst.Close()

        ' N_Conto restarts, so the third part's totals overwrite Rete from index 0. Entries left
        ' from this part beyond the new count are never read, because the final grand-total loop
        ' stops at N_Conto - 1.
        N_Conto = 0

        ' Third query: the same columns, except that Conto is the contact's Nomesocietà through a
        ' left join on contatti, and only rows with Idcontatto>0 are kept. The closing-account ids
        ' are listed in a different order, which does not change the OR test.
        TblInput = "Select "

        TblInput += " Conti.idprogetto,"

        TblInput += " Contatti.Nomesocietà As Conto,"

        TblInput += " Conti.ContoReport As [Budget Item],"

        TblInput += " " & NomeContabilità & ".DataTransazione as [Data Mov],"

        TblInput += " " & NomeContabilità & ".DataReport as [Data Report],"

        TblInput += " " & NomeContabilità & ".NumeroTransazione As [N Trans],"

        TblInput += " " & NomeContabilità & ".Description,"

        TblInput += " " & NomeContabilità & ".Ref_Nr,"

        TblInput += " valute.descrizione as Currency,"


        TblInput += " " & NomeContabilità & ".ImportoDepositi- " & NomeContabilità & ".ImportoPrelievi AS Amount,"

        TblInput += " " & NomeContabilità & ".DareRendiconto- " & NomeContabilità & ".AvereRendiconto AS [Converted],"

        TblInput += " " & NomeContabilità & ".SezIva,"

        TblInput += " " & NomeContabilità & ".TipoIva, "

        TblInput += " " & NomeContabilità & ".NumeroFattura,"
        TblInput += " " & NomeContabilità & ".NumerofatturaAcquisto, "
        TblInput += " " & NomeContabilità & ".DataFattura,"

        TblInput += " " & NomeContabilità & ".idsede"

        TblInput += " FROM "
        TblInput += " " & NomeContabilità
        TblInput += " INNER JOIN Conti "
        TblInput += " ON Conti.IdConto= " & NomeContabilità & ".IDConto"
        TblInput += " left join contatti on contatti.idcontatto =  " & NomeContabilità & ".idcontatto"
        TblInput += " INNER JOIN valute "
        TblInput += " ON valute.Id= " & NomeContabilità & ".IDValuta"
        TblInput += " WHERE"
        TblInput += " ( " & NomeContabilità & ".DataReport"
        TblInput += " Between "
        TblInput += " CONVERT(DATETIME, '" & Year(DataInizio) & "-" & Month(DataInizio) & "-" & Day(DataInizio) & "', 102)"
        TblInput += " And"
        TblInput += " CONVERT(DATETIME, '" & Year(DataFine) & "-" & Month(DataFine) & "-" & Day(DataFine) & "', 102)"

        TblInput += " )"
        TblInput += " And"
        TblInput += " (("
        TblInput += " " & NomeContabilità & ".IdProgettorendiconto)=" & Id_Progetto

        TblInput += " )"
        TblInput += " And"
        TblInput += "  ("
        TblInput += " " & NomeContabilità & ".Idcontatto>0"
        TblInput += " )"
        TblInput += " and (NOT EXISTS"
        TblInput += " (SELECT  * FROM   " & NomeContabilità & " AS B "
        TblInput += "  WHERE"
        TblInput += " B.NumeroTransazione =  " & NomeContabilità & ".NumeroTransazione"

        TblInput += " and B.idsede =  " & NomeContabilità & ".idsede"
        TblInput += " and ("
        TblInput += " b.idconto = " & Id_contoApertura()
        TblInput += " or"
        TblInput += " b.idconto = " & Id_contoChiusuraE()
        TblInput += " or"
        TblInput += " b.idconto = " & Id_contoChiusuraP()
        TblInput += " )))"
        TblInput += " ORDER BY"
        ' Ordering by ContoReport before nomesocietà means a company that appears under two budget
        ' items forms two separate groups, since the break below tests field 1 only.
        TblInput += " conti.idprogetto desc, Conti.ContoReport,contatti.nomesocietà,"
        TblInput += " " & NomeContabilità & ".DataReport,"
        TblInput += " " & NomeContabilità & ".NumeroTransazione,"
        TblInput += " " & NomeContabilità & ".idsede,"
        TblInput += " " & NomeContabilità & ".Description,"
        TblInput += " valute.descrizione"


        Codice = ""

        ' The same rst object is reopened. Rows are appended below the previous part because C is
        ' not reset.
        rst.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        While Not rst.EOF
            rst00 = rst
            C = C + 1

            ' Groups here break on field 1, the company name, rather than on the budget item.
            If (IsNt(Codice) = False) And Codice <> rst.Fields(1).Value Then
                k = (C - PosizAutom)
                Stringa = "=SUM(R[-" & k & "]C:R[-1]C)"
                C = C + 1

                Rete(N_Conto) = C

                If N_Conto < 500 Then N_Conto = N_Conto + 1


                MyXl.Application.Cells.Item(C, 6).Value = "Total"

                MyXl.Application.Cells.Item(C, 6).Font.Bold = True

                MyXl.Application.Cells.Item(C, 9).Value = Stringa
                MyXl.Application.Cells.Item(C, 9).Font.Bold = True

                MyXl.Application.Cells.Item(C, 11).Value = Stringa
                MyXl.Application.Cells.Item(C, 11).Font.Bold = True

                PosizAutom = C
                C = C + 2
                For W = 1 To 11
                    MyXl.Application.Cells.Item(C, W).Select
                    MyXl.Application.Cells.Item(C, W).Font.Bold = True

                    With MyXl.Application.Selection.Font

                        .NAME = "Times New Roman"
                        .Size = 12
                    End With

                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With
                Next
                MyXl.Application.Cells.Item(C, 1).Select
                MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(MyXl.Application.ActiveCell)

                Codice = rst.Fields(1).Value


                MyXl.Application.Cells.Item(C, 1).Value = rst.Fields(1).Value
                MyXl.Application.Cells.Item(C, 1).Font.Bold = True

                MyXl.Application.Cells.Item(C, 5).Value = "Budget Item"
                MyXl.Application.Cells.Item(C, 5).Font.Bold = True
                MyXl.Application.Cells.Item(C, 6).Value = rst.Fields(1).Value & " " & rst.Fields(0).Value
                MyXl.Application.Cells.Item(C, 6).Font.Bold = True

                C = C + 1

            End If
            ' First group of this part: C was already raised at the top of the pass, so the
            ' heading goes two rows below the last total, and PosizAutom points at the heading
            ' itself, which makes the later SUM start on the first data row. For example, a last
            ' total on row 40 gives the heading on row 42 and data from row 43.
            If IsNt(Codice) Then
                PosizAutom = C + 1

                C = C + 1
                For W = 1 To 11
                    MyXl.Application.Cells.Item(C, W).Select
                    MyXl.Application.Cells.Item(C, W).Font.Bold = True

                    With MyXl.Application.Selection.Font

                        .NAME = "Times New Roman"
                        .Size = 12
                    End With
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With
                Next

                Codice = rst.Fields(1).Value


                MyXl.Application.Cells.Item(C, 1).Value = rst.Fields(1).Value
                MyXl.Application.Cells.Item(C, 1).Font.Bold = True
                MyXl.Application.Cells.Item(C, 5).Value = "Budget Item"
                MyXl.Application.Cells.Item(C, 5).Font.Bold = True
                MyXl.Application.Cells.Item(C, 6).Value = rst.Fields(1).Value & " " & rst.Fields(0).Value
                MyXl.Application.Cells.Item(C, 6).Font.Bold = True

                C = C + 1

            End If

            MyXl.Application.Cells.Item(C, 1).Select
            T = 0
            ' This part uses the first sheet's layout rather than the titles above it: fields 1 to
            ' 8 in columns 1 to 8, Amount in 9 with its running total in 10, and Converted in 11
            ' with its running total in 12. The rate goes in 13, and SezIva to DataFattura fill 14
            ' to 18.
            For W = 1 To 8
                T = T + 1
                MyXl.Application.Cells.Item(C, T).Value = rst.Fields(W).Value


            Next

            T = T + 1

            'amount
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("Amount").Value


            'converted amount
            T = T + 1

            'Converted
            MyXl.Application.Cells.Item(C, T).Font.Bold = True
            MyXl.Application.Cells.Item(C, T).Interior.ColorIndex = 34

            Stringa = "=R[-1]C+RC[-1]"

            MyXl.Application.Cells.Item(C, T).Value = Stringa
            W = 10
            T = T + 1

            MyXl.Application.Cells.Item(C, T).Value = rst.Fields(W).Value

            T = T + 1

            Stringa = "=R[-1]C+RC[-1]"
            MyXl.Application.Cells.Item(C, T).Value = Stringa


            MyXl.Application.Cells.Item(C, T).Font.Bold = True
            MyXl.Application.Cells.Item(C, T).Interior.ColorIndex = 34


            ' The rate is column 9 over column 11. The cell gets 1 when IsNt holds for column 11's
            ' value, or for column 10's, the running Amount total.
            T = T + 1
            If IsNt(MyXl.Application.Cells.Item(C, T - 2).Value) = False Then
                Stringa = "=RC[-4]/RC[-2]"
            Else
                Stringa = "1"
            End If
            If IsNt(MyXl.Application.Cells.Item(C, T - 3).Value) Then Stringa = "1"

            MyXl.Application.Cells.Item(C, T).Value = Stringa
            MyXl.Application.Cells.Item(C, T).Font.Bold = True
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("SezIva").Value
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("tipoiva").Value
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("NumeroFattura").Value
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("NumerofatturaAcquisto").Value
            T = T + 1
            MyXl.Application.Cells.Item(C, T).Value = rst.Fields("DataFattura").Value

            rst00 = Nothing
            O1 = 0

            rst.MoveNext()
        End While


        ' Closes the last company group with the same k arithmetic, measured from the PosizAutom
        ' set at its heading.
        k = (C - PosizAutom)
        Stringa = "=SUM(R[-" & k & "]C:R[-1]C)"
        C = C + 1
        Rete(N_Conto) = C
        If N_Conto < 500 Then N_Conto = N_Conto + 1

        MyXl.Application.Cells.Item(C, 6).Value = "Total"
        MyXl.Application.Cells.Item(C, 6).Font.Bold = True

        MyXl.Application.Cells.Item(C, 9).Value = Stringa
        MyXl.Application.Cells.Item(C, 9).Font.Bold = True

        MyXl.Application.Cells.Item(C, 11).Value = Stringa
        MyXl.Application.Cells.Item(C, 11).Font.Bold = True

        ' This grand total covers the contact part only. Its second loop stops at N_Conto - 1, the
        ' index of the final total just stored. For example, totals on rows 50, 57 and 63 give
        ' N_Conto 3 and, on row 65, =(R[-15]C)+(R[-8]C)+(R[-2]C).
        C = C + 2
        k = 2
        Stringa = "="
        For i = 0 To 0
            If IsNt(Rete(i)) Then Exit For
            k = (C - Rete(i))
            Stringa = Stringa & "(R[-" & k & "]C)"
        Next i
        For i = 1 To N_Conto - 1
            If IsNt(Rete(i)) = False Then
                k = (C - Rete(i))
                Stringa = Stringa & "+(R[-" & k & "]C)"
            End If
        Next i

        MyXl.Application.Cells.Item(C, 6).Value = "Total"
        MyXl.Application.Cells.Item(C, 6).Font.Bold = True

        MyXl.Application.Cells.Item(C, 9).Value = Stringa
        MyXl.Application.Cells.Item(C, 9).Font.Bold = True

        MyXl.Application.Cells.Item(C, 11).Value = Stringa
        MyXl.Application.Cells.Item(C, 11).Font.Bold = True

        c4 = 1

        While c4 <= 11

            MyXl.Application.Cells.Item(C, c4).Interior.ColorIndex = 41

            MyXl.Application.Cells.Item(C, c4).Font.ColorIndex = 2
            MyXl.Application.Cells.Item(C, c4).Font.Size = 14
            c4 = c4 + 1

        End While

        rst.Close()

        Exit Sub

ConvertiMouse:
        If rst.State = ADODB.ObjectStateEnum.adStateClosed Then
            ' rrcd0 is shared at module level, and calling Open on an already open recordset
            ' raises an error, so it is closed here before leaving.
            If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd0.Close()
            Exit Sub
        End If
        Resume Next

    End Sub

End Module
