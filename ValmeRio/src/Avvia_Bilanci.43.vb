Imports ADODB
Imports Microsoft.Office.Interop

Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    Private Sub ExportRiepEuroCP()

        ' The accounting name chosen here is set before any query string is built in this method,
        ' so the queries presumably read it.
        If (Escluso = True) Then
            NomeContabilità = "PN_loco"
        Else
            NomeContabilità = "Partitadoppia"
        End If

        Dim I As Double
        Dim M As Double
        ' Any runtime error jumps to the handler, which reports it and stops the export.
        On Error GoTo ErrExportRiepEuroCP
        Dim NRow As Integer
        Dim NRowSaldo As Integer
        Dim NCol As Integer
        Dim NUpRowCP As Integer

        Dim BudgetItemOld As String

        FocusSheet("CAccount")
        ' Selecting every cell makes the two font blocks below apply to the whole sheet, not only
        ' to the used range.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        xlSheet.Range("A1:Z4").Select()
        xlSheet.Range("A1:Z4").Font.Bold = True

        ' The title block starts at row 1 and grows by one row for each filter that is set, so the
        ' header row's position varies.
        I = 1
        If Not IsNt(C_Stato) Then
            MyXl.Application.Cells(I, 1).Value = "Country " & CaricaValore("stati", "DescStato", "idstato", C_Stato)
        End If

        If Not IsNt(C_Progetto) Then
            I = I + 1
            MyXl.Application.Cells(I, 1).Value = "Project " & CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End If

        ' A branch line is written for C_Sede if it is set, otherwise for C_Coord, never for both.
        If Not IsNt(C_Sede) Then
            I = I + 1
            MyXl.Application.Cells(I, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Sede)
        Else
            If Not IsNt(C_Coord) Then
                I = I + 1
                MyXl.Application.Cells(I, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Coord)
            End If
        End If

        I = I + 1
        MyXl.Application.Cells(I, 1).Value = "Between " & DataInizio.Text & " al " & DataFine.Text

        If Not IsNt(Id_Valuta) Then
            I = I + 1
            MyXl.Application.Cells(I, 1).Value = "Currency " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
        End If

        I = I + 1
        MyXl.Application.Cells(I, 2).Value = "Account"
        MyXl.Application.Cells(I, 3).Value = "Description"

        M = 3
        M = M + 1
        MyXl.Application.Cells(I, M).Value = "Curr"
        M = M + 1
        MyXl.Application.Cells(I, M).Value = "Amount In Curr"
        M = M + 1
        MyXl.Application.Cells(I, M).Value = "Balance In Euro"
        M = M + 1
        MyXl.Application.Cells(I, M).Value = "Branch"
        ' Each optional column shifts every later header one place right, and the SUM offsets in
        ' the loop are chosen to match.
        If DetField = True Then
            M = M + 1
            MyXl.Application.Cells(I, M).Value = "Field"
        End If

        If DetProj = True Then
            M = M + 1
            MyXl.Application.Cells(I, M).Value = "Project"
        End If

        M = M + 1
        MyXl.Application.Cells(I, M).Value = "C/Account"
        M = M + 1
        MyXl.Application.Cells(I, M).Value = "C/Account - Description"
        M = M + 1
        MyXl.Application.Cells(I, M).Value = "Debit"
        M = M + 1
        MyXl.Application.Cells(I, M).Value = "Credit"
        M = M + 1
        MyXl.Application.Cells(I, M).Value = "Balance"

        If DetField = True Then
            M = M + 1
            MyXl.Application.Cells(I, M).Value = "On Field"
        End If

        ' NRowSaldo marks the first data row, just below the header, and is passed to Total1 after
        ' the loop.
        NRowSaldo = I + 1

        rrcd1.Open(StringaQueryC_PartiteEuro, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' An empty result shows a message and leaves the sheet with only its titles and headers.
        If rrcd1.EOF = True Then
            MsgBox(S_NoRcd)
            rrcd1.Close()
            Exit Sub
        End If

        BudgetItemOld = ""
        If IsNt(BudgetItemOld) = True Then
            BudgetItemOld = rrcd1!BudgetItem
            NRowSaldo = I + 1
        End If

        Do While Not rrcd1.EOF

            I = I + 1

            ' Borders cover columns A to W of the account's own row, not the counterpart rows
            ' written below it.
            xlSheet.Range("A" & I & ":W" & I).Select()

            With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown)
                .LineStyle = Excel.Constants.xlNone
            End With
            With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp)
                .LineStyle = Excel.Constants.xlNone
            End With
            With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = Excel.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = Excel.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = Excel.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = Excel.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = Excel.XlBorderWeight.xlThin
            End With
            With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .Weight = Excel.XlBorderWeight.xlThin
            End With

            MyXl.Application.Cells(I, 1).Select()
            MyXl.Application.Cells(I, 2).Value = rrcd1!BudgetItem
            MyXl.Application.Cells(I, 3).Value = rrcd1.Fields("dettagli").Value

            M = 3
            M = M + 1
            MyXl.Application.Cells(I, M).Value = rrcd1!descrizione
            M = M + 1
            MyXl.Application.Cells(I, M).Value = rrcd1!SaldoValuta
            M = M + 1
            MyXl.Application.Cells(I, M).Value = rrcd1!SaldoEuro

            ' The counterpart block starts on the row after the account line, in column B.
            I = I + 1
            Stringa = "B" & I
            ' formule saldo data fine
            NCol = M
            ExportRsetInXls(Stringa, StringaCPCEuro())
            ' M is rebuilt from 7 plus 3 for DetField and 2 for DetProj, then 7 more, so NCol = M
            ' + 2 lands the totals past the last header. With no detail columns M is 14 and the
            ' totals go in columns 16 to 18.
            M = 7
            If DetField = True Then
                M = M + 3
            End If

            If DetProj = True Then
                M = M + 2
            End If
            NUpRowCP = I
            M = M + 7
            I = I + N_RigheRset - 1
            Stringa = "=SUM(R[-" & CStr(I - NUpRowCP) & "]C[-6]:RC[-6])"
            If DetField = True Then
                Stringa = "=SUM(R[-" & CStr(I - NUpRowCP) & "]C[-8]:RC[-8])"
                If DetProj = True Then
                    Stringa = "=SUM(R[-" & CStr(I - NUpRowCP) & "]C[-9]:RC[-9])"
                End If
            Else
                If DetProj = True Then
                    Stringa = "=SUM(R[-" & CStr(I - NUpRowCP) & "]C[-7]:RC[-7])"
                End If
            End If
            NCol = (M + 2)
            MyXl.Application.Cells(I, NCol).FormulaR1C1 = Stringa
            NCol = NCol + 1
            MyXl.Application.Cells(I, NCol).FormulaR1C1 = Stringa
            NCol = NCol + 1
            MyXl.Application.Cells(I, NCol).FormulaR1C1 = Stringa


            rrcd1.MoveNext()
        Loop

        rrcd1.Close()

        ' Total1 runs after the recordset is closed and gets the first data row and the last
        ' written row.
        Total1(BudgetItemOld, NRowSaldo, I)

        M = 6
        ' Excel turns the text into a formula that sums column E from row 5 down to the last row,
        ' and puts it in column F of that row.
        Stringa = "=SUM(E5:E" & I & ")"
        MyXl.Application.Cells(I, M).Value = Stringa
        ' Exit Sub stops the normal path before it reaches the error handler below.
        Exit Sub
ErrExportRiepEuroCP:
        MsgBox(Err.Description)
        ' The recordset is closed only when it is still open, so an error raised before or after
        ' the Open call does not fail again here.
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then rrcd1.Close()
    End Sub
End Class
