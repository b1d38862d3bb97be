' Exports detailed charge entries to Excel, one sheet per donor, each with Excel subtotals.
' ExportDetOneri first formats the List template sheet and writes heading lines and column
' captions in rows 1 to 5. It then walks the donors found in the EstraiMastri view suffixed with
' NomePc, copying List for each and filling the copy from row 6 down. A donor with more than 58000
' rows is split over several sheets, each holding a run of whole budget items. Any error skips the
' failing statement, and the view is dropped when all donors are done.
Imports System.Data.Sql

Partial Class Avvia_Bilanci
    Inherits Form

    Private Sub ExportDetOneri()

        ' Z counts the sheets already made for the current donor; it starts at 0, so the first
        ' copy of List goes to sheet position 4.
        Dim I As Integer, Z As Integer
        Dim Titolo As String = "List"
        Dim J As Double, K As Double
        ' M and N hold the first and last budget item of the current chunk, O the budget item on
        ' the row where the 58000-row cut fell, and OldM the donor's highest budget item, which
        ' marks the last chunk.
        Dim M As String, OldM As String, N As String, O As String, Txt As String
        Dim BudgetArray() As Integer
        Dim AccountArray() As Integer

        Titolo = "List"
        GestisciExcel.FocusSheet(Titolo)

        ' Selecting every cell makes the font blocks below apply to the whole List sheet, so every
        ' copy made from it later carries the same font.
        GestisciExcel.MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        With GestisciExcel.MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' Only this block sets the size; its other settings match the block above.
        With GestisciExcel.MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        J = 1

        ' From here an error jumps to VediErrore, whose Resume Next continues after the failing
        ' statement, so a failed query or Excel call leaves gaps instead of stopping the export.
        On Error GoTo VediErrore
        xlSheet.Range("A1:Z5").Select()
        xlSheet.Range("A1:Z5").Font.Bold = True

        ' Each filter that is set adds one heading line; J is advanced before each later line, so
        ' Country sits on row 1 and the rest follow below it.
        If Not IsNt(C_Stato) Then
            GestisciExcel.MyXl.Application.Cells(J, 1).Value = "Country " & CaricaValore("stati", "DescStato", "idstato", C_Stato)
        End If
        If Not IsNt(C_Progetto) Then
            J = J + 1
            FormattaRiga(J)
            GestisciExcel.MyXl.Application.Cells(J, 1).Value = "Project " & CaricaValore("progetti", "Donor", "id", C_Progetto)
        End If
        If Not IsNt(C_Sede) Then
            J = J + 1
            FormattaRiga(J)
            GestisciExcel.MyXl.Application.Cells(J, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Sede)
        End If
        J = J + 1
        GestisciExcel.MyXl.Application.Cells(J, 1).Value = "Between " & DataInizio.Text & " al " & DataFine.Text

        If Not IsNt(Id_Valuta) Then
            J = J + 1
            FormattaRiga(J)
            GestisciExcel.MyXl.Application.Cells(J, 1).Value = "Currency " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
        End If
        ' Captions always go on row 5, whatever the number of heading lines, because data is
        ' exported from A6 and both subtotal ranges start at A5.
        J = 5
        FormattaRiga(J)
        K = 1

        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Donor"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Budget Line"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Account"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Date"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Doc. Date"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Rcd. Number"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Branch"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Description"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Curr"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Debit in Curr"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Credit in Curr"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Debit"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Credit"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Debit Loc Curr"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Credit Loc Curr"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Project"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Account"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Field"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "Branch"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "A"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "A"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "A"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "A"
        K = K + 1
        GestisciExcel.MyXl.Application.Cells(J, K).Value = "A"
        K = 1

        On Error GoTo VediErrore
        sql = StringaQueryDettaglioOneri(DataInizio.Text, DataFine.Text, BCurr, ConField, DetField, _
                                         DetProj, C_Sede, C_Coord, C_Progetto, C_Donor)
        M = ""
        OldM = ""
        N = ""
        O = ""
        Txt = ""

        ' rrcd30 walks the donors while rrcd3 is reused for every helper query, so rrcd3 must be
        ' closed before it is opened again.
        With rrcd30
            sql = "select Donor from  EstraiMastri" & NomePc & " GROUP BY Donor ORDER BY Donor"
            ' ADO cursor type 3 is a static cursor, which supports the MoveLast calls used to read
            ' the final row of each result.
            .Open(sql, cn, 3, 3)
            Do While Not .EOF
                M = ""
                OldM = ""
                N = ""
                O = ""
                ' Txt is the donor prepared by Controlla_Likestringa and placed inside LIKE '...'
                ' in every query for this donor.
                Txt = Controlla_Likestringa(.Fields("Donor").Value)

                sql = "select Donor, BudgetItem from "
                sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                sql = sql & vbCrLf & " WHERE  Donor  like '" & Txt & "'"
                sql = sql & vbCrLf & " GROUP BY"

                sql = sql & vbCrLf & "  Donor, BudgetItem"
                sql = sql & vbCrLf & " ORDER BY"
                sql = sql & vbCrLf & "  Donor, BudgetItem"

                I = ContaRigheExp("select BudgetItem from EstraiMastri" & NomePc & " WHERE Donor like '" & Txt & "'", OldM)
                ' Rows come grouped and sorted by BudgetItem, so the final row gives OldM, the
                ' donor's highest budget item; chunking stops once a chunk ends on it.
                rrcd3.Open(sql, cn, 3, 3)
                If Not rrcd3.EOF Then
                    rrcd3.MoveLast()
                    OldM = rrcd3.Fields("BudgetItem").Value
                End If
                rrcd3.Close()

                ' Example: for 130000 rows, the first pass takes the first 58000 rows by
                ' BudgetItem. M is their first item and O the item on row 58000. Rows of O may
                ' continue past the cut, so N becomes the last item below O and the sheet holds M
                ' to N in full. Later passes start after N.
                If I > 58000 Then
Riprova:
                    ' M is empty only on the first pass, since it is cleared per donor and set to
                    ' O after each sheet.
                    If IsNt(M) Then
                        sql = "select TOP (58000)  BudgetItem from"
                        sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                        sql = sql & vbCrLf & " WHERE Donor   like '" & Txt & "'"
                        sql = sql & vbCrLf & " ORDER BY"
                        sql = sql & vbCrLf & "    BudgetItem"

                        rrcd3.Open(sql, cn, 3, 3)
                        If Not rrcd3.EOF Then
                            M = rrcd3.Fields("BudgetItem").Value
                            rrcd3.MoveLast()
                            O = rrcd3.Fields("BudgetItem").Value
                        End If
                        rrcd3.Close()

                        'N
                        sql = "select TOP (58000)  BudgetItem from"
                        sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                        sql = sql & vbCrLf & " WHERE  "
                        ' The strict < O drops the item that may be split at the cut; if all 58000
                        ' rows share one item, nothing comes back and N stays empty.
                        sql = sql & vbCrLf & " BudgetItem < '" & Replace(O, "'", "''") & "'"
                        sql = sql & vbCrLf & " and Donor   like '" & Txt & "'"
                        sql = sql & vbCrLf & " ORDER BY"
                        sql = sql & vbCrLf & "   BudgetItem"
                        rrcd3.Open(sql, cn, 3, 3)
                        If Not rrcd3.EOF Then
                            rrcd3.MoveLast()
                            N = rrcd3.Fields("BudgetItem").Value
                        End If
                        rrcd3.Close()
                    Else
                        'prendo il nuovo campo
                        sql = "select TOP (58000) BudgetItem from "
                        sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                        sql = sql & vbCrLf & " WHERE  "
                        ' A later pass starts just after the previous sheet's last item; M gets
                        ' the next item, and N and O the item on the last row of this batch.
                        sql = sql & vbCrLf & " BudgetItem > '" & Replace(N, "'", "''") & "'"
                        sql = sql & vbCrLf & " and Donor   like '" & Txt & "'"
                        sql = sql & vbCrLf & " ORDER BY"
                        sql = sql & vbCrLf & " BudgetItem"
                        rrcd3.Open(sql, cn, 3, 3)
                        If Not rrcd3.EOF Then
                            M = rrcd3.Fields("BudgetItem").Value
                            rrcd3.MoveLast()
                            N = rrcd3.Fields("BudgetItem").Value
                            O = N
                        End If
                        rrcd3.Close()
                        ' When the batch did not reach OldM, its last item may be cut off, so N is
                        ' pulled back to the last item below O as on the first pass; when it did
                        ' reach OldM, all remaining rows fit and N stays.
                        If N <> OldM Then
                            'ripreno il vecchio valore
                            sql = "select TOP (58000) BudgetItem from "
                            sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                            sql = sql & vbCrLf & " WHERE  "
                            sql = sql & vbCrLf & " BudgetItem < '" & Replace(O, "'", "''") & "'"
                            sql = sql & vbCrLf & " and BudgetItem >= '" & Replace(M, "'", "''") & "'"
                            sql = sql & vbCrLf & " and Donor   like '" & Txt & "'"
                            sql = sql & vbCrLf & " ORDER BY"
                            sql = sql & vbCrLf & "    BudgetItem"
                            rrcd3.Open(sql, cn, 3, 3)
                            If Not rrcd3.EOF Then
                                rrcd3.MoveLast()
                                N = rrcd3.Fields("BudgetItem").Value
                            End If
                            rrcd3.Close()
                        End If
                    End If
                    GestisciExcel.MyXl.Application.Sheets("List").Select()
                    ' Copying after sheet 4+Z-1 and renaming sheet 4+Z keeps a donor's chunks at
                    ' positions 4, 5, 6 in order; since Z restarts per donor, each donor's sheets
                    ' are inserted ahead of earlier donors' sheets.
                    GestisciExcel.MyXl.Application.Sheets("List").Copy(After:=GestisciExcel.MyXl.Application.Sheets(4 + Z - 1))
                    GestisciExcel.MyXl.Application.Sheets(5).Select()
                    ' Z is appended so the chunk sheets of one donor get distinct names, ending in
                    ' 0, 1, 2 and so on.
                    Stringa = "SubAccounts " & .Fields("Donor").Value & Z
                    GestisciExcel.MyXl.Application.Sheets(4 + Z).Name = Stringa
                    GestisciExcel.FocusSheet(Stringa)

                    sql = "select  * from "
                    sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                    sql = sql & vbCrLf & " WHERE  "
                    sql = sql & vbCrLf & " BudgetItem between '" & Replace(M, "'", "''") & "'"
                    ' If the N query found nothing, N is empty and so below M; raising N to M
                    ' keeps the BETWEEN range valid, and the sheet then holds item M alone.
                    If N < M Then
                        'O porti il nuovo valore.....
                        N = M
                    End If
                    sql = sql & vbCrLf & " AND '" & Replace(N, "'", "''") & "'"
                    sql = sql & vbCrLf & " AND Donor   like '" & Txt & "'"
                    sql = sql & vbCrLf & " Order BY "
                    sql = sql & vbCrLf & " Donor "
                    sql = sql & vbCrLf & ", BudgetItem, Titolobreve "
                    sql = sql & vbCrLf & ", Datatransazione "
                    sql = sql & vbCrLf & ", Datafattura "
                    sql = sql & vbCrLf & ", numerotransazione "

                    ' N_RigheRset is then read as the number of exported rows to size the subtotal
                    ' range.
                    GestisciExcel.ExportRsetInXls("A6", sql)
                    ' The range runs from the header on row 5 down. With 100 exported rows it
                    ' reads "A5 :V106".
                    Stringa = "A5 :V" & N_RigheRset + 6
                    GestisciExcel.MyXl.Application.Visible = True
                    GestisciExcel.MyXl.Application.Cells(2, 1).select()


                    ' Subtotal treats row 5 as the header, groups on the seventh column of the
                    ' range and sums the listed column positions, adding a total row below each
                    ' group without removing earlier subtotals.
                    If Not IsNt(N_RigheRset) Then
                        GestisciExcel.MyXl.Application.Range(Stringa).Select()

                        BudgetArray = {14, 15, 16, 17, 18, 20, 21, 22}

                        GestisciExcel.MyXl.Application.Selection.Subtotal(GroupBy:=7, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=BudgetArray, _
                                                                  Replace:=False, PageBreaks:=False, SummaryBelowData:=True)


                    End If

                    ' M = O only marks that a first pass has run, since the next batch query sets
                    ' M again. When this sheet ended on OldM the donor is finished; otherwise
                    ' control returns to Riprova for the next chunk.
                    Z = Z + 1
                    M = O
                    If OldM = N Then GoTo EsciForse
                    GoTo riprova
                Else


                    ' Up to 58000 rows: one copy of List, named after the donor alone, receives
                    ' all of the donor's rows.
                    GestisciExcel.MyXl.Application.Sheets("List").Select()
                    GestisciExcel.MyXl.Application.Sheets("List").Copy(After:=GestisciExcel.MyXl.Application.Sheets(4 + Z - 1))
                    GestisciExcel.MyXl.Application.Sheets(5).Select()

                    Stringa = "SubAccounts " & .Fields("Donor").Value
                    GestisciExcel.MyXl.Application.Sheets(4 + Z).Name = Stringa
                    GestisciExcel.FocusSheet(Stringa)
                    sql = "select * from "
                    sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                    sql = sql & vbCrLf & " WHERE Donor   like '" & Txt & "'"
                    sql = sql & vbCrLf & " Order BY "
                    sql = sql & vbCrLf & " Donor "
                    sql = sql & vbCrLf & ", BudgetItem, Titolobreve "
                    sql = sql & vbCrLf & ", Datatransazione "
                    sql = sql & vbCrLf & ", Datafattura "
                    sql = sql & vbCrLf & ", numerotransazione "

                    ' J is still 5 here, so FormattaRiga is applied to the caption row of the new
                    ' sheet.
                    FormattaRiga(J)

                    GestisciExcel.ExportRsetInXls("A6", sql)
                    If Not IsNt(N_RigheRset) Then
                        ' This range ends at column S; the subtotal groups on column 2 and sums
                        ' columns 10 to 15.
                        Stringa = "A5 :S" & N_RigheRset + 6

                        GestisciExcel.MyXl.Application.Visible = True
                        GestisciExcel.MyXl.Application.Cells(2, 1).Select()
                        If Not IsNt(N_RigheRset) Then
                            GestisciExcel.MyXl.Application.Range(Stringa).Select()
                            AccountArray = {10, 11, 12, 13, 14, 15}

                            GestisciExcel.MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=AccountArray, _
                                                         Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
                        End If
                    End If
                End If
' Both paths meet here; resetting Z puts the next donor's first sheet at position 4 again.
EsciForse:
                Z = 0
                .MoveNext()
            Loop
            .Close()
        End With

        ' Errors are now simply skipped, so a failing drop still lets the sub return normally.
        On Error Resume Next

        ' The view read by every query above is removed once all donors have been exported.
        sql = "Drop view EstraiMastri" & NomePc
        cn.Execute(sql)

        ' Exit Sub keeps normal flow out of VediErrore, since Resume Next raises an error when no
        ' error is being handled.
        Exit Sub
VediErrore:

        Resume Next

    End Sub


End Class
