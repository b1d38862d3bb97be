' Exports a project balance summary to the "TBalance" Excel sheet. It writes a header block
' describing the active filters, then a row of column titles, then one bordered row for each
' record of the balance query. When a record's Loco value is present, a second recordset is pasted
' from column F of that row, and the row counter moves past the pasted block. Finally Excel is
' made visible and, when DetField is set, Excel subtotals are added over the title and data rows.
' Runtime errors resume at the next statement, so one failing step does not stop the export.
Imports ADODB
Imports Microsoft.Office.Interop
Partial Friend Class Avvia_Bilanci
    Inherits Form

#Region "Toolbar"


    Private Sub ExportRiepBilEuroCP()
        ' The handler at err_altro only does Resume Next, so a failing cell write, lookup or field
        ' read is skipped and execution carries on with the following statement.
        On Error GoTo err_altro

        Dim Xls_Col As Double
        Dim Xls_Rigo As Double
        Dim ultimariga As Integer
        Dim NomeProgetto As String
        Dim Col_Excel As Integer
        Dim Rigo_Titoli As Double

        FocusSheet("TBalance")

        ' The whole sheet is selected so both font blocks apply to every cell. The second block
        ' repeats the first and also sets size 8.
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
        xlSheet.Range("A1:Z4").Select()
        xlSheet.Range("A1:Z4").Font.Bold = True

        ' Country goes on row 1 only when set, and the project line always increments first. With
        ' every filter set, the layout is country 1, project 2, branch 3, period 4, currency 5 and
        ' titles 6. With no country, row 1 stays empty.
        Xls_Rigo = 1

        If IsNothing.IsNt(C_Stato) = False Then

            MyXl.Application.Cells(Xls_Rigo, 1).Value = "Country " & CaricaValore("stati", "DescStato", "idstato", C_Stato)

        End If

        If IsNothing.IsNt(C_Progetto) = False Then
            Xls_Rigo = Xls_Rigo + 1
            MyXl.Application.Cells(Xls_Rigo, 1).Value = "Project " & CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End If
        ' A set C_Sede takes precedence over C_Coord. Both are resolved against the same branch
        ' table and column.
        If IsNothing.IsNt(C_Sede) = False Then
            Xls_Rigo = Xls_Rigo + 1
            MyXl.Application.Cells(Xls_Rigo, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Sede)
        ElseIf IsNothing.IsNt(C_Coord) = False Then
            Xls_Rigo = Xls_Rigo + 1
            MyXl.Application.Cells(Xls_Rigo, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Coord)
        End If
        Xls_Rigo = Xls_Rigo + 1
        ' The period line is written unconditionally, whichever filters are set.
        MyXl.Application.Cells(Xls_Rigo, 1).Value = "Between " & DataInizio.Text & " al " & DataFine.Text

        If IsNothing.IsNt(Id_Valuta) = False Then
            Xls_Rigo = Xls_Rigo + 1
            MyXl.Application.Cells(Xls_Rigo, 1).Value = "Currency " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
        End If

        Xls_Rigo = Xls_Rigo + 1
        ' The titles row is remembered because it is the first row of the subtotal range built
        ' after the loop.
        Rigo_Titoli = Xls_Rigo
        Xls_Col = 0
        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Project"
        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Debit"
        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Credit"
        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Balance"

        ' DetField inserts "On Field" at column 5 and "Field" at column 7, shifting every later
        ' title right. With DetField the titles span 20 columns (A to T); without it they span 18.
        If DetField = True Then
            Xls_Col = Xls_Col + 1
            MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "On Field"
        End If

        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Branch"

        If DetField = True Then
            Xls_Col = Xls_Col + 1
            MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Field"
        End If

        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Order By"
        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Kind"
        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Key"
        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Account"
        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Account - Description"
        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Debit"
        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Credit"
        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Balance"
        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "Loco"

        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "IdGruppo"

        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "IdComp"

        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "IdField"

        Xls_Col = Xls_Col + 1
        MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = "IdProg"

        ultimariga = Xls_Rigo + 1

        ' When the query returns no rows, a message is shown and the sub exits. The header and
        ' titles stay in the sheet, and Excel is not made visible, because that happens only after
        ' the loop.
        rrcd1.Open(StringaQueryBilancio(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = True Then
            MsgBox(S_NoRcd)
            rrcd1.Close()
            Exit Sub
        End If



        While Not rrcd1.EOF = True


            Xls_Rigo = Xls_Rigo + 1

            ' Each data row gets thin continuous borders on all edges and inner lines across A to
            ' Z, with both diagonals cleared.
            xlSheet.Range("A" & Xls_Rigo & ":Z" & Xls_Rigo).Select()

            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalDown)
                .LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            End With

            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalUp)
                .LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            End With
            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop)

                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin


            End With


            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            End With

            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            End With

            Xls_Col = 0
            Xls_Col = Xls_Col + 1
            MyXl.Application.Cells(Xls_Rigo, Xls_Col).Select()

            ' Record fields fill columns 1 to 5 in a fixed order: Titolobreve, DebitEuro,
            ' CreditEuro, SaldoEuro, Loco.
            NomeProgetto = rrcd1.Fields("Titolobreve").Value
            MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = rrcd1.Fields("Titolobreve").Value

            Xls_Col = Xls_Col + 1
            MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = rrcd1.Fields("DebitEuro").Value

            Xls_Col = Xls_Col + 1
            MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = rrcd1.Fields("CreditEuro").Value

            Xls_Col = Xls_Col + 1
            MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = rrcd1.Fields("SaldoEuro").Value

            Xls_Col = Xls_Col + 1
            MyXl.Application.Cells(Xls_Rigo, Xls_Col).Value = rrcd1.Fields("Loco").Value

            ' The detail block is anchored at column F on the same row as its project line.
            Stringa = "F" & Xls_Rigo
            Col_Excel = Xls_Col

            C_Double = rrcd1.Fields("Loco").Value

            ' Detail rows are exported only when IsNothing.IsNt does not report the Loco value as
            ' missing. The counter then advances by N_RigheRset - 1. For example, a project on row
            ' 8 with N_RigheRset = 5 leaves Xls_Rigo at 12, and the next project lands on row 13.
            If IsNothing.IsNt(C_Double) = False Then

                ExportRsetInXls(Stringa, StringaCPTBalance())
                Xls_Rigo = Xls_Rigo + N_RigheRset - 1

            End If
            ultimariga = Xls_Rigo

            rrcd1.MoveNext()
        End While

        rrcd1.Close()

        ' A cell below the last written row is explicitly set to an empty value.
        MyXl.Application.Cells(Xls_Rigo + 1, 1).Value = ""
        ' The subtotal range runs from the column titles row down to the last written row, across columns A to T.
        Stringa = "A" & Rigo_Titoli & ":T" & Xls_Rigo


        ' Excel is shown here, so the user sees the sheet while the subtotal step still runs.
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()


        If IsNothing.IsNt(Xls_Rigo) = False Then
            MyXl.Application.Range(Stringa).Select()

            ' Column numbers in Subtotal are relative to column A of the range. With DetField,
            ' GroupBy 8 is "Order By", and TotalList 13 to 16 sums the detail Debit, Credit,
            ' Balance and Loco columns. Replace:=True swaps out any existing subtotals, and totals
            ' are placed below each group.
            If DetField = True Then
                Dim Array(3) As Integer
                Array(0) = 13
                Array(1) = 14
                Array(2) = 15
                Array(3) = 16

                MyXl.Application.Selection.Subtotal(GroupBy:=8, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=Array, Replace:=True,
                                                 PageBreaks:=False, SummaryBelowData:=True)
            End If
        End If
        Exit Sub

' Every runtime error in the sub lands here and resumes after the failing statement, so the sub
' never raises to its caller.
err_altro:
        Resume Next

    End Sub

#End Region

End Class
