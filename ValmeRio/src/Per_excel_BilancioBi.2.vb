' Writes two project reports into the Excel instance held in MyXl, one for the account returned by
' Id_ContoIntroiti and one for the account returned by Id_ContoAperturaMagazzinoIniziale, both
' with the same layout. Each routine makes Excel visible and writes the company header from
' datiazienda into rows 1 to 5. It then walks one recordset of per-project totals from
' TmpBilancioRiassunto, and for each project opens a nested recordset of that project's RGO.1 and
' RGO.2 lines. Every row position comes from the shared Riga counter, so the per-project and
' grand-total formulas depend on the exact order in which Riga is advanced. Excel is hidden again
' once writing ends.
Partial Module Per_excel_BilancioBi
    Public Sub Crea_Excel_Intrioti(ByRef DataInizio As Date, ByRef DataFine As Date)
        Dim c As String = ""
        Dim Colonna As String
        Dim dare As String = ""
        Colonna = ""
        ' Riga is not local and keeps its value between calls, so it must be reset before any row
        ' arithmetic.
        Riga = 0
        MyXl.Application.Visible = True

        'intestazione
        TblInput = "select * from datiazienda"

        rrcd0.Open(TblInput, cn, 3, 3)
        If Not rrcd0.EOF Then
            ' Only the first datiazienda record is read; if the table is empty, rows 1 to 5 stay
            ' blank.
            MyXl.Application.Cells(1, 1).Value = (rrcd0.Fields("nome").Value)
            MyXl.Application.Cells(2, 1).Value = (rrcd0.Fields("Via").Value)
            MyXl.Application.Cells(3, 1).Value = (rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value)
            ' The tax-code and VAT lines are written only when IsNt is false for the field, so
            ' rows 4 and 5 can be left empty.
            If Not IsNt(rrcd0.Fields("Codicefiscale").Value) Then
                MyXl.Application.Cells(4, 1).Value = ("Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value)
            End If

            If Not IsNt(rrcd0.Fields("PartitaIva").Value) Then
                MyXl.Application.Cells(5, 1).Value = ("Partita Iva " & rrcd0.Fields("PartitaIva").Value)
            End If
        End If
        rrcd0.Close()

        ' Fields come back in the order Id, Dettagli, Nomeconto, ParzialeEuroConto, and the loop
        ' below reads them by those positions (0 to 3).
        sql = " SELECT"
        sql = sql & vbCrLf & " progetti.Id, "
        sql = sql & vbCrLf & " progetti.titolobreve as Dettagli, "
        sql = sql & vbCrLf & " TmpBilancioRiassunto.Nomeconto, "
        sql = sql & vbCrLf & " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " progetti "
        sql = sql & vbCrLf & " Left JOIN  TmpBilancioRiassunto"
        sql = sql & vbCrLf & " ON TmpBilancioRiassunto.idprogettorendiconto = progetti.Id "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "  TmpBilancioRiassunto.idconto=" & Id_ContoIntroiti()
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " progetti.Id, "
        sql = sql & vbCrLf & " TmpBilancioRiassunto.nomeconto, "
        sql = sql & vbCrLf & " progetti.titolobreve "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " ParzialeEuroConto desc "
        ' The header ends at row 5, and each project adds 2 before writing, so the first project
        ' lands on row 8.
        Riga = 6
        rrcd1.Open(sql, cn, 3, 3)
        If rrcd1.EOF Then
        Else
            c = " "

            Dim RigaPrimoContoSpese As Integer
            Dim I As Integer
            dare = " "
            Colonna = " "
            Do Until rrcd1.EOF
                ' The two increments leave one blank row between project blocks.
                Riga = Riga + 1
                With rrcd1
                    Riga = Riga + 1
                    ' This row is the top of the G range and the D cell that the block's total
                    ' formulas refer to.
                    RigaPrimoContoSpese = Riga
                    For N = 1 To 2
                        MyXl.Application.Cells(Riga, N + 1).Value = (rrcd1.Fields(N).Value)
                    Next
                    ' The amount is written with its sign flipped, so D shows the negated database
                    ' sum.
                    MyXl.Application.Cells(Riga, 4).Value = (rrcd1.Fields(3).Value * -1)
                    ' The project id is passed through CLng before being concatenated into the
                    ' query text.
                    sql = " SELECT"
                    sql = sql & vbCrLf & " TmpBilancioRiassunto.nomeconto as Nomeconto, "
                    sql = sql & vbCrLf & " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " TmpBilancioRiassunto "
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " (idprogettorendiconto = " & CLng(rrcd1.Fields("id").Value)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " (idchiave like 'RGO.1%' or idchiave like 'RGO.2%')"
                    sql = sql & vbCrLf & "  )"
                    sql = sql & vbCrLf & " group BY "
                    sql = sql & vbCrLf & " TmpBilancioRiassunto.nomeconto "
                    sql = sql & vbCrLf & " ORDER BY "
                    sql = sql & vbCrLf & " ParzialeEuroConto desc "
                    rrcd2.Open(sql, cn, 3, 3)
                    If Not rrcd2.EOF Then
                        Do Until rrcd2.EOF
                            ' Each charge line goes on its own row, starting on the project's row,
                            ' so the first charge shares a row with the title and amount.
                            MyXl.Application.Cells(Riga, 6).Value = ("Oneri " & rrcd2.Fields(0).Value)
                            MyXl.Application.Cells(Riga, 7).Value = (rrcd2.Fields(1).Value)
                            Riga = Riga + 1
                            rrcd2.MoveNext()
                        Loop
                        ' Example: project row 8 with three charges fills G8 to G10 and leaves
                        ' Riga at 11, so H11 gets =sum(G8:G11) and I11 gets =D8-H11; the range
                        ' includes the empty G11.
                        Stringa = "=sum(G" & RigaPrimoContoSpese & ":G" & Riga & ") "
                        MyXl.Application.Cells(Riga, 8).Value = (Stringa)
                        'totale
                        MyXl.Application.Cells(Riga, 2).Value = (("Totale  " & rrcd1.Fields("dettagli").Value))
                        Stringa = "=D" & RigaPrimoContoSpese & "-H" & Riga & " "
                        MyXl.Application.Cells(Riga, 9).Value = (Stringa)
                        For I = 1 To 9
                            MyXl.Application.Cells(Riga, I).Font.Bold = True
                        Next
                    End If
                    RigaPrimoContoSpese = Riga
                    rrcd2.Close()
                End With
                ' A project with no charge lines gets no total row; Riga stays on its title row
                ' and the next block starts two rows lower.
                rrcd1.MoveNext()
            Loop
            ' Leaves one blank row after the last block before the grand-total row.
            Riga = Riga + 2

            ' Example: a last total row at 11 puts the grand total on 13, with ranges ending at
            ' row 12. The ranges start at row 6 so they cover every block; G holds only charge
            ' lines and H only block totals, so each column is counted once.
            Stringa = "=sum(D6:D" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 4).Value = (Stringa)
            MyXl.Application.Cells(Riga, 2).Value = ("Totale  ")
            Stringa = "=sum(G6:G" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 7).Value = (Stringa)
            Stringa = "=sum(H6:H" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 8).Value = (Stringa)
            Stringa = "=sum(I6:I" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 9).Value = (Stringa)
            For I = 1 To 9
                MyXl.Application.Cells(Riga, I).Font.Bold = True
            Next

            rrcd1.Close()
        End If
        Close_rrcd()
        ' The workbook is hidden again after writing; it is not saved or closed here.
        MyXl.Application.Visible = False

    End Sub

    ''' <summary>
    ''' Same layout as Crea_Excel_Intrioti, but it filters on the account from
    ''' Id_ContoAperturaMagazzinoIniziale and keeps only report project ids above 10000001.
    ''' </summary>
    Public Sub Crea_Excel_ApertureProgetti(ByRef DataInizio As Date, ByRef DataFine As Date)
        Dim c As String = ""
        Dim Colonna As String
        Dim dare As String = ""
        Colonna = ""
        ' Reset because Riga carries over from any earlier report.
        Riga = 0
        MyXl.Application.Visible = True

        'intestazione
        TblInput = "select * from datiazienda"

        ' Writes the same company header as the other report into rows 1 to 5.
        rrcd0.Open(TblInput, cn, 3, 3)
        If Not rrcd0.EOF Then
            MyXl.Application.Cells(1, 1).Value = (rrcd0.Fields("nome").Value)
            MyXl.Application.Cells(2, 1).Value = (rrcd0.Fields("Via").Value)
            MyXl.Application.Cells(3, 1).Value = (rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value)
            If Not IsNt(rrcd0.Fields("Codicefiscale").Value) Then
                MyXl.Application.Cells(4, 1).Value = ("Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value)
            End If

            If Not IsNt(rrcd0.Fields("PartitaIva").Value) Then
                MyXl.Application.Cells(5, 1).Value = ("Partita Iva " & rrcd0.Fields("PartitaIva").Value)
            End If
        End If
        rrcd0.Close()

        sql = " SELECT"
        sql = sql & vbCrLf & " progetti.Id, "
        sql = sql & vbCrLf & " progetti.titolobreve as Dettagli, "
        sql = sql & vbCrLf & " TmpBilancioRiassunto.Nomeconto, "
        sql = sql & vbCrLf & " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " progetti  "
        sql = sql & vbCrLf & " left JOIN  TmpBilancioRiassunto"
        sql = sql & vbCrLf & " ON TmpBilancioRiassunto.idprogettorendiconto = progetti.Id "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "  TmpBilancioRiassunto.idconto=" & Id_ContoAperturaMagazzinoIniziale()
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & "  TmpBilancioRiassunto.idprogettorendiconto >10000001"
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " progetti.Id, "
        sql = sql & vbCrLf & " TmpBilancioRiassunto.nomeconto, "
        sql = sql & vbCrLf & " progetti.titolobreve "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " ParzialeEuroConto desc "
        rrcd1.Open(sql, cn, 3, 3)
        ' Riga is set after the recordset is opened, which has no effect on the result, because
        ' the query does not use Riga.
        Riga = 6
        If rrcd1.EOF Then
        Else
            c = " "

            Dim RigaPrimoContoSpese As Integer
            Dim I As Integer
            dare = " "
            Colonna = " "
            Do Until rrcd1.EOF
                Riga = Riga + 1
                With rrcd1
                    Riga = Riga + 1
                    ' Marks the block's top row for the H sum and the D minus H formula.
                    RigaPrimoContoSpese = Riga
                    For N = 1 To 2
                        MyXl.Application.Cells(Riga, N + 1).Value = (rrcd1.Fields(N).Value)
                    Next
                    ' Unlike the other report, the amount is written without changing its sign.
                    MyXl.Application.Cells(Riga, 4).Value = (rrcd1.Fields(3).Value)
                    sql = " SELECT"
                    sql = sql & vbCrLf & " TmpBilancioRiassunto.nomeconto as Nomeconto, "
                    sql = sql & vbCrLf & " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " TmpBilancioRiassunto "
                    sql = sql & vbCrLf & " where "
                    ' The charge lines are matched by the project id from the outer recordset,
                    ' using the same RGO.1 and RGO.2 key prefixes as the other report.
                    sql = sql & vbCrLf & " (idprogettorendiconto = " & CLng(rrcd1.Fields("id").Value)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " (idchiave like 'RGO.1%' or idchiave like 'RGO.2%')"
                    sql = sql & vbCrLf & "  )"
                    sql = sql & vbCrLf & " group BY "
                    sql = sql & vbCrLf & " TmpBilancioRiassunto.nomeconto "
                    sql = sql & vbCrLf & " ORDER BY "
                    sql = sql & vbCrLf & " ParzialeEuroConto desc "
                    rrcd2.Open(sql, cn, 3, 3)
                    If Not rrcd2.EOF Then
                        Do Until rrcd2.EOF
                            MyXl.Application.Cells(Riga, 6).Value = ("Oneri " & rrcd2.Fields(0).Value)
                            MyXl.Application.Cells(Riga, 7).Value = (rrcd2.Fields(1).Value)
                            Riga = Riga + 1
                            rrcd2.MoveNext()
                        Loop
                        Stringa = "=sum(G" & RigaPrimoContoSpese & ":G" & Riga & ") "
                        MyXl.Application.Cells(Riga, 8).Value = (Stringa)
                        'totale
                        MyXl.Application.Cells(Riga, 2).Value = (("Totale  " & rrcd1.Fields("dettagli").Value))
                        Stringa = "=D" & RigaPrimoContoSpese & "-H" & Riga & " "
                        MyXl.Application.Cells(Riga, 9).Value = (Stringa)
                        For I = 1 To 9
                            MyXl.Application.Cells(Riga, I).Font.Bold = True
                        Next
                    End If
                    RigaPrimoContoSpese = Riga
                    rrcd2.Close()
                End With
                ' As in the other report, a project without charge lines gets no total row.
                rrcd1.MoveNext()
            Loop
            ' The grand totals go two rows below the last written row; their ranges run from row 6
            ' to the row above.
            Riga = Riga + 2

            Stringa = "=sum(D6:D" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 4).Value = (Stringa)
            MyXl.Application.Cells(Riga, 2).Value = ("Totale  ")
            Stringa = "=sum(G6:G" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 7).Value = (Stringa)
            Stringa = "=sum(H6:H" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 8).Value = (Stringa)
            Stringa = "=sum(I6:I" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 9).Value = (Stringa)
            For I = 1 To 9
                MyXl.Application.Cells(Riga, I).Font.Bold = True
            Next

            rrcd1.Close()
        End If
        ' Close_rrcd is called on both paths, including when the main query returns no rows and no
        ' data is written.
        Close_rrcd()
        ' Hides Excel once the report is complete.
        MyXl.Application.Visible = False

    End Sub

End Module
