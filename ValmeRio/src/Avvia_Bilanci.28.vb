' Fills the "Resume" worksheet with an account summary read from a database query. The output has
' a header block describing the chosen filters, a column heading row, one bordered row per record,
' a shaded subtotal row between groups and a closing balance formula. ExportRiep does the whole
' export from shared form state (MyXl, xlSheet, rrcd1, cn, StringaQuery, the filter values and the
' check boxes), so these must be set before it runs. Check8 selects the column layout that every
' later cell position and formula depends on.
Imports Microsoft.Office.Interop.Excel
Imports xl = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CntRiga and CntColonna track the current cell; CntRiga1 holds the first row of the group
    ''' being written, which the subtotal formulas start from.
    ''' </summary>
    Private Sub ExportRiep()
        Dim CntRiga As Double, CntColonna As Double
        Dim CntRiga1 As Integer
        Dim CodiceAppoggio As String

        FocusSheet("Resume")
        ' Selecting every cell makes the font settings below apply to the whole sheet; A1 is then
        ' made the active cell.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = xl.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' This block repeats the one above and adds size 8, so the whole sheet ends in 8-point
        ' Times New Roman.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = xl.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' Only rows 1 to 4 are bold, so with every filter set the Currency line on row 5 and the
        ' heading row on row 6 stay normal weight.
        xlSheet.Range("A1:Z4").Select()
        xlSheet.Range("A1:Z4").Font.Bold = True
        ' The Country line always owns row 1; when no country is set, row 1 stays blank and the
        ' next line still goes on row 2.
        CntRiga = 1
        If Not IsNothing.IsNt((C_Stato)) Then
            MyXl.Application.Cells(CntRiga, 1).Value = "Country " & CaricaValoriControlli.CaricaValore("stati", "DescStato", "idstato", C_Stato)
        End If
        If Not IsNothing.IsNt((C_Progetto)) Then
            CntRiga = CntRiga + 1
            MyXl.Application.Cells(CntRiga, 1).Value = "Project " & CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End If

        ' A branch in C_Sede takes precedence over C_Coord; both are looked up in the same table,
        ' and at most one Branch line is written.
        If Not IsNothing.IsNt((C_Sede)) Then
            CntRiga = CntRiga + 1
            MyXl.Application.Cells(CntRiga, 1).Value = "Branch " & CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_Sede)
        Else
            If Not IsNothing.IsNt((C_Coord)) Then
                CntRiga = CntRiga + 1
                MyXl.Application.Cells(CntRiga, 1).Value = "Branch " & CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_Coord)
            End If
        End If
        CntRiga = CntRiga + 1
        ' The period line is always written, taken straight from the two date text boxes.
        MyXl.Application.Cells(CntRiga, 1).Value = "Between " & DataInizio.Text & " al " & DataFine.Text
        If Not IsNothing.IsNt((Id_Valuta)) Then
            CntRiga = CntRiga + 1
            MyXl.Application.Cells(CntRiga, 1).Value = "Currency " & CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", Id_Valuta)
        End If
        CntRiga = CntRiga + 1
        MyXl.Application.Cells(CntRiga, 1).Value = "Class."
        ' When Check8 is unchecked, columns A to E hold Class, Account, Debit, Credit and Balance;
        ' when checked, Description is inserted, moving Debit, Credit and Balance to D, E and F.
        ' The later formulas hard-code these letters.
        Select Case Check8.CheckState
            Case CheckState.Unchecked
                MyXl.Application.Cells(CntRiga, 2).Value = "Account"
                CntColonna = 2
            Case Else
                MyXl.Application.Cells(CntRiga, 2).Value = "Account"
                MyXl.Application.Cells(CntRiga, 3).Value = "Description"
                CntColonna = 3
        End Select
        CntColonna = CntColonna + 1
        MyXl.Application.Cells(CntRiga, CntColonna).Value = "Debit"
        CntColonna = CntColonna + 1
        MyXl.Application.Cells(CntRiga, CntColonna).Value = "Credit"
        CntColonna = CntColonna + 1
        MyXl.Application.Cells(CntRiga, CntColonna).Value = "Balance"

        CntRiga1 = CntRiga + 1
        rrcd1.Open(StringaQuery, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' On an empty result the user is told and the sheet keeps only the header block.
        If rrcd1.EOF = True Then
            MsgBox(S_NoRcd)
            rrcd1.Close()
            Exit Sub
        End If
        CodiceAppoggio = ""
        ' When IsNt reports the holder empty, it is seeded with the first record's group, so that
        ' record does not count as a group change and gets no subtotal row above it.
        If IsNothing.IsNt((CodiceAppoggio)) Then
            CodiceAppoggio = rrcd1.Fields("IdGruppi").Value
            CntRiga1 = CntRiga + 1
        End If
        Do While rrcd1.EOF = False
            CntRiga = CntRiga + 1
            ' Example: with the heading on row 6 and records in G1 on rows 7 and 8, a third record
            ' in G2 brings CntRiga to 9. Row 9 is then shaded and given the G1 subtotal, CntRiga1
            ' and CntRiga both move to 10, and the G2 record lands on row 10. Groups are detected
            ' only by a change of value, so records must come ordered by IdGruppi or a group is
            ' split.
            If Not CodiceAppoggio = rrcd1.Fields("IdGruppi").Value Then
                CodiceAppoggio = rrcd1.Fields("IdGruppi").Value
                ' The shaded span runs from column A to the column Lettera gives for the query's
                ' field count plus three.
                xlSheet.Range("A" & CntRiga & ":" & Lettera(rrcd1.Fields.Count + 3) & CntRiga).Select()
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 15
                    .Pattern = xl.Constants.xlBoth
                End With
                Select Case Check8.CheckState
                    Case CheckState.Unchecked
                        ' The subtotal is debit minus credit over the group's rows, including this
                        ' blank subtotal row, and goes in the Balance column. Example: group rows
                        ' 6 to 8 with the subtotal on row 9 gives "=SUM(C6:C9)-SUM(D6:D9)" in
                        ' E9.
                        Stringa = "=SUM(C" & CntRiga1 & ":C" & CntRiga & ")-SUM(D" & CntRiga1 & ":D" & CntRiga & ")"
                        CntColonna = 5
                    Case Else
                        CntColonna = 6
                        Stringa = "=SUM(D" & CntRiga1 & ":D" & CntRiga & ")-SUM(E" & CntRiga1 & ":E" & CntRiga & ")"
                End Select
                MyXl.Application.Cells(CntRiga, CntColonna).Value = Stringa
                CntRiga1 = CntRiga + 1
                CntRiga = CntRiga + 1
            End If
            ' Each record row gets thin borders on every edge and between its cells.
            xlSheet.Range("A" & CntRiga & ":" & Lettera(rrcd1.Fields.Count + 3) & CntRiga).Select()
            MyXl.Application.Selection.Borders(xl.XlBordersIndex.xlDiagonalDown).LineStyle = xl.Constants.xlNone
            MyXl.Application.Selection.Borders(xl.XlBordersIndex.xlDiagonalUp).LineStyle = xl.Constants.xlNone
            With MyXl.Application.Selection.Borders(xl.XlBordersIndex.xlEdgeLeft)
                .LineStyle = xl.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = xl.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(xl.XlBordersIndex.xlEdgeTop)
                .LineStyle = xl.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = xl.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(xl.XlBordersIndex.xlEdgeBottom)
                .LineStyle = xl.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = xl.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(xl.XlBordersIndex.xlEdgeRight)
                .LineStyle = xl.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = xl.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(xl.XlBordersIndex.xlInsideVertical)
                .LineStyle = xl.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = xl.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(xl.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = xl.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = xl.XlBorderWeight.xlThin
            End With

            MyXl.Application.Cells(CntRiga, 1).Select()
            ' The group code always goes in column A; the next columns follow Check8 as in the
            ' heading row.
            MyXl.Application.Cells(CntRiga, 1).Value = rrcd1.Fields("IdGruppi").Value
            Select Case Check8.CheckState
                Case CheckState.Unchecked
                    MyXl.Application.Cells(CntRiga, 2).Value = rrcd1.Fields("Conto").Value
                    CntColonna = 2
                Case Else
                    MyXl.Application.Cells(CntRiga, 2).Value = rrcd1.Fields("BudgetItem").Value
                    MyXl.Application.Cells(CntRiga, 3).Value = rrcd1.Fields("dettagli").Value
                    CntColonna = 3
            End Select
            ' Debit comes from Incassi and Credit from Pagamenti; the Balance cell of a record row
            ' is left empty.
            CntColonna = CntColonna + 1
            MyXl.Application.Cells(CntRiga, CntColonna).Value = rrcd1.Fields("Incassi").Value
            CntColonna = CntColonna + 1
            MyXl.Application.Cells(CntRiga, CntColonna).Value = rrcd1.Fields("Pagamenti").Value
            CntColonna = CntColonna + 1
            If Check5.CheckState = CheckState.Checked Then
            End If
            If Check6.CheckState = CheckState.Checked Then
            End If
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()
        ' The last group is never closed inside the loop because no further change follows it, so
        ' Total1 receives its code together with its first and last rows.
        Total1(CodiceAppoggio, CntRiga1, CntRiga)
        ' The grand balance always starts at row 5, whatever the height of the header block. It is
        ' written into the Balance cell of the last record row, which the loop leaves empty.
        Select Case Check8.CheckState
            Case CheckState.Unchecked
                Stringa = "=SUM(C5:C" & CntRiga & ")-SUM(D5:D" & CntRiga & ")"
                CntColonna = 5
            Case Else
                Stringa = "=SUM(D5:D" & CntRiga & ")-SUM(E5:E" & CntRiga & ")"
                CntColonna = 6
        End Select
        MyXl.Application.Cells(CntRiga, CntColonna).Value = Stringa

    End Sub
End Class
