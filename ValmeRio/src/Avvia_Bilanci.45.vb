' Writes a balance-by-project report into the "List" worksheet of an open Excel instance. It
' resets fonts, prints the active filters as heading lines and writes a column header row, then
' walks an ADODB recordset with one project per sheet row. For each project it fills the first
' five columns and passes that row's F cell to ExportRsetInXls with a second query, which writes
' account-level lines from there. The row counter then moves down by N_RigheRset so the next
' project starts below that block. Runtime errors are skipped through Resume Next instead of
' stopping the export.
Imports Microsoft.Office.Interop
Imports ADODB


Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form


    Private Sub ExportRiepBilEuroCPSelConti()

        ' Paired with Resume Next at the end: any failing statement, whether an Excel call or the
        ' query open, is skipped and execution continues with the following line, so the caller
        ' never sees an error.
        On Error GoTo Gesterror

        Dim Riga_Fin As Integer
        ' riga is the current sheet row, carried from the filter lines through the header and into
        ' the data rows; colonna is reset per row and counts columns from 1.
        Dim riga, colonna As Double
        Dim Riga_iniz As Integer
        Dim DesProgetto As String
        Dim Ultima_Colonna_Print As Integer

        ' -----------
        'SELEZIONA SHEET
        ' -----------
        FocusSheet("List")

        '-------------
        'SELEZIONO TUTTO
        '-------------
        MyXl.Application.Cells.Select()

        '-------------
        'SETTO FONT PER TUTTO
        '-------------
        xlSheet.Range("A1").Activate()
        ' Cells.Select above selected the whole sheet, and activating A1 does not change that, so
        ' these font settings apply to every cell.
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        '-------------
        'SETTO FONT PER TUTTO
        '-------------

        With MyXl.Application.Selection.Font
            ' Repeats the whole-sheet font settings and also sets size 8, since the full selection
            ' is still active.
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        '--------------
        'METTE RANGE INIZIALI IN GRASSETTO
        '--------------
        xlSheet.Range("A1:Z4").Select()
        ' Only rows 1 to 4 are bolded, so the header row is bold only when few filters are set.
        ' With all five heading lines printed, rows 1 to 5 are headings and the header falls on
        ' row 6, outside this range.
        xlSheet.Range("A1:Z4").Font.Bold = True

        '-------------------------
        'STAMPO SELEZIONI
        '-------------------------    
        riga = 1
        'stato
        If IsNt(C_Stato) = False Then
            ' Each heading line is printed only when its filter is set, with the description
            ' fetched through CaricaValore. An unset country leaves row 1 empty because riga
            ' starts at 1 and later lines increment before writing.
            MyXl.Application.Cells(riga, 1).Value = "Country " & CaricaValore("stati", "DescStato", "idstato", C_Stato)
        End If

        'progetto
        If IsNt(C_Progetto) = False Then
            riga = riga + 1
            MyXl.Application.Cells(riga, 1).Value = "Project " & CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End If
        'sede
        If IsNt(C_Sede) = False Then
            riga = riga + 1
            MyXl.Application.Cells(riga, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Sede)
        ElseIf IsNt(C_Coord) = False Then
            riga = riga + 1
            MyXl.Application.Cells(riga, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Coord)
        End If
        'date
        riga = riga + 1
        ' The date line is always printed. With only dates set, row 1 stays blank, the dates go on
        ' row 2 and the header goes on row 3.
        MyXl.Application.Cells(riga, 1).Value = "Between " & DataInizio.Text & " al " & DataFine.Text

        'valuta
        If IsNt(Id_Valuta) = False Then
            riga = riga + 1
            MyXl.Application.Cells(riga, 1).Value = "Currency " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
        End If

        ' The header row goes directly below the last heading line.
        riga = riga + 1
        colonna = 0

        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Project"
        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Debit"
        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Credit"
        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Balance"
        ' DetField adds the "On Field" and "Field" headers, shifting every later header one or two
        ' columns to the right.
        If DetField = True Then
            colonna = colonna + 1
            MyXl.Application.Cells(riga, colonna).Value = "On Field"
        End If
        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Branch"

        If DetField = True Then
            colonna = colonna + 1
            MyXl.Application.Cells(riga, colonna).Value = "Field"
        End If

        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Order By"
        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Kind"

        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Key"

        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Account"
        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Account - Description"
        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Debit"
        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Credit"
        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "Balance"

        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "IdGruppo"
        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "IdComp"
        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "IdField"
        colonna = colonna + 1
        MyXl.Application.Cells(riga, colonna).Value = "IdProg"

        Riga_iniz = riga + 1

        ' rrcd1 and cn are shared fields. The recordset is closed on both exit paths below so it
        ' can be reopened on a later call.
        rrcd1.Open(StringaQueryBilancioSelContiCp, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        '---------------
        'stampa righe del recordset selezionato
        '---------------
        If rrcd1.EOF Then
            ' On an empty result the user gets a message and the sheet keeps only the headings and
            ' header row.
            MsgBox(S_NoRcd())
            rrcd1.Close()
            Exit Sub
        End If

        '--------------
        'SCORRO TUTTI I RECORD
        '--------------
        While Not rrcd1.EOF = True

            riga = riga + 1

            ' Each data row selects A:Z and clears diagonal borders before drawing thin continuous
            ' borders on the outer edges and between cells.
            xlSheet.Range("A" & riga & ":Z" & riga).Select()
            With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown)
                .LineStyle = Excel.Constants.xlNone
            End With

            '-------------
            'ALTRO BORDO
            '------------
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

            colonna = 0

            colonna = colonna + 1
            MyXl.Application.Cells(riga, colonna).Select()
            DesProgetto = rrcd1.Fields("Titolobreve").Value
            ' The first five columns are fixed: title, debit, credit, balance and Loco, read
            ' straight from the project recordset.
            MyXl.Application.Cells(riga, colonna).Value = rrcd1.Fields("Titolobreve").Value
            colonna = colonna + 1
            MyXl.Application.Cells(riga, colonna).Value = rrcd1.Fields("DebitEuro").Value
            colonna = colonna + 1
            MyXl.Application.Cells(riga, colonna).Value = rrcd1.Fields("CreditEuro").Value
            colonna = colonna + 1
            MyXl.Application.Cells(riga, colonna).Value = rrcd1.Fields("SaldoEuro").Value
            colonna = colonna + 1
            MyXl.Application.Cells(riga, colonna).Value = rrcd1.Fields("Loco").Value

            'della riga in excel
            Stringa = "F" & riga

            '------------
            'stampa  DEI TOTALI SELEZIONATI
            '------------

            'in questo caso la colonna non viene utilizzata ma calcolata dalla query
            Ultima_Colonna_Print = colonna

            ' Stringa is the anchor cell, for example "F12" when riga is 12, and the account lines
            ' for this project are written starting there.
            Call ExportRsetInXls(Stringa, StringaCPTBalanceSelContiCp)

            Riga_Fin = riga

            ' Moves riga to the last row used by the account block. For example, a project on row
            ' 8 with N_RigheRset of 3 sets riga to 10, and the loop's increment puts the next
            ' project on row 11.
            riga = riga + N_RigheRset - 1


            rrcd1.MoveNext()

        End While


        ' Releases the shared recordset after the last project row.
        rrcd1.Close()

        If IsNt(riga) = False Then
            '-----------------------------------
            'STAMPA TOTALI
            '----------------------------------

        End If

        ' Keeps normal completion from falling into the error handler.
        Exit Sub
Gesterror:
        ' Execution returns to the statement after the one that raised the error.
        Resume Next

    End Sub

End Class
