' Exports an ADO recordset of ledger detail rows to Excel through Interop, writing one row per
' record. Rows in columns J and M carry running-balance formulas. After the rows, the subtotal
' routines run and a bold, coloured grand-total row is written. A second routine moves the
' "Mastri" sheet to the end, adds and renames a new "Mastri_n" sheet, and sets its fonts, widths
' and date formats. Both routines share module state: the MyXl application, the Riga/Colonna cell
' cursor, the Rip* accumulators and the Segue sheet counter. The export must run its steps in
' order: reset, then rows, then subtotals, then grand total, then clearing the accumulators.
Imports Microsoft.Office.Interop
Imports System.Math
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports ADODB

Partial Module Per_Excel_Conti



    Public Sub Crea_Excel_MastriNewDettagli()

        ' Testing BOF as well as EOF means an empty recordset writes nothing at all, not even the
        ' total row.
        If rrcd1.EOF Or rrcd1.BOF Then
            Exit Sub
        End If

        ' Resets the shared cursor, accumulators and remembered keys, so each export starts at row
        ' 0 with the sheet counter back at 0.
        z1 = 0
        z2 = 0
        z3 = 0
        N = 0
        i = 0
        Riga = 0
        Colonna = 1
        Riga = 0
        Colonna = 1
        Segue = 0


        SuperTotale = 0

        RipSContoDv = 0
        RipSContoAv = 0
        RipSContoD = 0
        RipSContoA = 0
        RipSConto = 0
        RipSContoV = 0
        RipMastroDv = 0
        RipMastroAv = 0
        RipMastroD = 0
        RipMastroA = 0
        RipSContoV = 0
        RipContoDv = 0
        RipContoAv = 0
        RipContoD = 0
        RipContoA = 0
        RipConto = 0
        RipContoV = 0
        Ffflag = 0

        RigaInizioMastro = 0
        RigaInizioConto = 0
        RigaInizioSConto = 0
        RigaInizioProgetto = 0
        rigaInizioValuta = 0
        rigaInizioSede = 0
        memoria_Mastro = ""
        memoria_Conto = ""
        memoria_SConto = ""
        MemoriaValutaDes = ""
        MemoriaProgetto = 0
        MemoriaSede = 0
        MemoriaSedeAmm = 0


        ' From here a failing cell write is skipped, so one bad field does not stop the row.
        On Error Resume Next
        Dim rsComune1 As Recordset
        While Not rrcd1.EOF

            ' rsComune1 refers to the same Recordset object as rrcd1. Its MoveNext therefore
            ' advances rrcd1 and eventually ends the While, and setting it to Nothing drops only
            ' this reference.
            rsComune1 = rrcd1

            If rrcd1.EOF Then
                Exit While
            End If

            ' Runs before each record, before Riga is advanced for that record.
            Intestazione_Excel()

            Riga = Riga + 1
            Colonna = 1
            MyXl.Application.Cells(Riga, 1).Select()
            MyXl.Application.Cells(Riga, Colonna).value = rrcd1.Fields("BudgetItem").Value


            ' progressivo mastro
            For N = 7 To 14

                Colonna = Colonna + 1
                ' Fields 7 to 14 fill columns 2 to 9 (B to I), so field 7 lands in B and field 14
                ' in I.
                MyXl.Application.Cells(Riga, Colonna).value = rrcd1.Fields(N).Value

                ' Field 9 sits in column D. Its value is rewritten with the city from elencosedi,
                ' looked up by the record's idsede and appended after a space.
                If N = 9 Then
                    MyXl.Application.Cells(Riga, Colonna).value = rrcd1.Fields(N).Value & " " &
                       CaricaValore("elencosedi", "Città", "idsede", rrcd1.Fields("idsede").Value)


                End If

            Next N

            ' istruttoria prov. allegato
            If IsNt(rrcd1.Fields(N).Value) Then
                Stringa = rrcd1.Fields(N - 1).Value
            End If


            ' After the loop N is 15, so these checks and the write below use field 15.
            If IsNt(rrcd1.Fields(N).Value) Then
                Stringa = rrcd1.Fields(N).Value
            End If

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            ' Column J gets field 15 here, but the next statement replaces it with a formula.
            MyXl.Application.Cells(Riga, Colonna).value = rrcd1.Fields(N).Value

            ' For Riga = 5 this gives "=J4 + H5-I5": the previous row's J plus H minus I, so the
            ' balance accumulates down the sheet.
            MyXl.Application.Cells(Riga, Colonna).value =
               "=J" & Riga - 1 & " + H" & Riga & "-I" & Riga

            ' progressivo conto

            For N = 15 To 16

                ' Fields 15 and 16 go to columns K and L.
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).value = rrcd1.Fields(N).Value

                If IsNt(rrcd1.Fields(N).Value) Then
                    Stringa = rrcd1.Fields(N).Value
                End If

            Next N

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

            ' Same running balance for M from K and L, e.g. "=M4 + K5-L5" on row 5.
            MyXl.Application.Cells(Riga, Colonna).value =
               "=M" & Riga - 1 & " + K" & Riga & "-L" & Riga

            ' Column N shows "No" when IsNt holds for Spunta, otherwise "Yes". In the Else branch
            ' field 17 is written first and then replaced.
            If IsNt(rrcd1.Fields("Spunta").Value) Then
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).value = "No"
            Else
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                MyXl.Application.Cells(Riga, Colonna).value = rrcd1.Fields(N).Value
                MyXl.Application.Cells(Riga, Colonna).value = "Yes"
            End If


            ' progressivo conto
            For N = 18 To 19

                Colonna = Colonna + 1
                ' Fields 18 and 19 go to O and P; fields 20 to 22 are not written.
                MyXl.Application.Cells(Riga, Colonna).value = rrcd1.Fields(N).Value

            Next N


            ' The remaining fields fill the following columns, so the row width grows with the
            ' recordset's field count.
            For N = 23 To rrcd1.Fields.Count - 1

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).value = rrcd1.Fields(N).Value
            Next N


            ' The column after the last field receives memoria_SConto.
            Colonna = Colonna + 1
            ' lettura nome conto per totale
            MyXl.Application.Cells(Riga, Colonna).value = memoria_SConto

            ' A failed MoveNext shows its message and ends the loop, going on to the totals.
            ' Silent skipping is then restored.
            On Error GoTo errori
            rsComune1.MoveNext()
            On Error Resume Next
            rsComune1 = Nothing
        End While

fineRecord:
        On Error Resume Next

        ' Subtotals run in this order: partial sub-account, sub-account, account, then master.
        ParzialeSConto()

        TotaleSConto()

        TotaleConto()


        TotaleMastro()

        ' totale generale
        Riga = Riga + 1
        ' Bolds columns A to Z (1 to 26) of the grand-total row.
        For i = 1 To 26

            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True


        Next i


        ' Only the exact code "IT" gets the Italian label; any other value gets the other label.
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 5).value = "Totale  Generale"

            Case Else
                MyXl.Application.Cells(Riga, 5).value = "Gran Total"

        End Select

        ' Copies the master-level totals before the accumulators are cleared below.
        Stringa1 = RipMastroDv
        Stringa2 = RipMastroAv
        Stringa3 = RipMastroD
        Stringa4 = RipMastroA

        ' The grand total goes in column M, the account running-balance column.
        MyXl.Application.Cells(Riga, 13).value = SuperTotale


        ' Cleared after the total row so a later export starts from zero.
        RipSContoDv = 0
        RipSContoAv = 0
        RipSContoD = 0
        RipSContoA = 0
        RipSConto = 0
        RipSContoV = 0
        RipMastroDv = 0
        RipMastroAv = 0
        RipMastroD = 0
        RipMastroA = 0
        RipSContoV = 0
        RipContoDv = 0
        RipContoAv = 0
        RipContoD = 0
        RipContoA = 0
        RipConto = 0
        RipContoV = 0


        For i = 1 To 26

            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True


            ' Selection is the single cell just selected, so font and fill are applied cell by
            ' cell.
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 11

            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 46

            End With

        Next i

        ' Stops execution from falling into the handler below.
        Exit Sub

errori:
        MsgBox(Err.Description)
        ' Jumps to the totals, so the sheet still gets subtotals and a grand total after an error.
        Resume fineRecord
    End Sub


    Private Sub InserisciFoglio()

        Dim wk1 As Workbook
        Dim k As Window
        Dim i As Integer
        Dim NOmefoglio As String

        With MyXl.Application

            ' The handler only does Resume Next, so any failing step in this block is skipped.
            On Error GoTo errInserisci

            .Worksheets("Mastri").Select()
            .Cells(1, 1).Select()

            i = .Sheets.Count

            .Worksheets("Mastri").Select()
            ' i holds the sheet count, so "Mastri" is moved after the last sheet.
            .Worksheets("Mastri").MOve(After:=MyXl.Application.Sheets(i))

            wk1 = MyXl.Application.ActiveWorkbook

            ' Both variables are set from the same index i and so refer to the same worksheet.
            wksSheetByIndex = MyXl.Application.Worksheets(i)
            wksSheetByName = MyXl.Application.Worksheets(i)


            NOmefoglio = MyXl.Application.Worksheets(wk1.Sheets.Count).NAME
            wk1 = Nothing


            Stringa = NOmefoglio


            ' seleziona l'ultimo foglio
            k = .ActiveWindow

            i = CObj(k).Sheets.Count

            k.ScrollWorkbookTabs(, MyXl.Application.Worksheets.Count)

            ' Adds one sheet. With no Before or After given, Excel places it before the active
            ' sheet.
            wksNewSheet = MyXl.Application.Worksheets.Add(, , 1)

            NOmefoglio = MyXl.Application.Worksheets(i).NAME

            k = Nothing


            ' Segue is reset to 0 by the export routine, so the first sheet after that is named
            ' "Mastri_1".
            Segue = Segue + 1
            Stringa = "Mastri_" & Segue

        End With

        On Error Resume Next

        FocusSheet(NOmefoglio)

        ' Renames whichever sheet is active after focusing NOmefoglio. If the rename fails, for
        ' instance on a name already in use, the error is ignored.
        MyXl.ActiveSheet.NAME = Stringa

        FocusSheet(Stringa)

        ' The font settings apply to the current selection, whatever range that is.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8.5
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
            .ColorIndex = Excel.Constants.xlAutomatic
        End With

        ' largh colonne
        MyXl.Application.Columns("B:B").Select()
        ' Columns B, C and U get width 9.52 and a day/month/year date format.
        MyXl.Application.Selection.ColumnWidth = 9.52
        MyXl.Application.Selection.NumberFormat = "dd/mm/yyyy"

        MyXl.Application.Columns("C:C").Select()
        MyXl.Application.Selection.ColumnWidth = 9.52
        MyXl.Application.Selection.NumberFormat = "dd/mm/yyyy"

        MyXl.Application.Columns("U:U").Select()
        MyXl.Application.Selection.ColumnWidth = 9.52
        MyXl.Application.Selection.NumberFormat = "dd/mm/yyyy"

        MyXl.Application.Columns("H:M").Select()
        ' Sets the width on the range directly, unlike the other columns, which are set through
        ' the selection.
        MyXl.Application.Columns("H:M").ColumnWidth = 12.11

        MyXl.Application.Columns("O:P").Select()
        MyXl.Application.Selection.ColumnWidth = 13.57

        Exit Sub
errInserisci:
        Resume Next
    End Sub


End Module
