' Builds a yearly treasury sheet through the Excel instance held in MyXl. It formats the
' "Introiti" sheet and writes a title and column headings. It then fills one row per account read
' from the conti table. Header row 2 holds twelve month-end dates of AnnoPrev in columns 7, 9,
' ..., 29, while each account row gets twelve pairs of F_VenditeMese values in columns 7 to 30,
' dated from DataInizio onward. The routine depends on module-level state: MyXl, xlSheet, the
' connection cn, the recordset rrcd1, Id_Progetto and AnnoPrev, which must be set before the call.
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Partial Module PerExcel_Previsionali

    '**************************************************************************
    'ANCHE SE CHIAMATA "ESPORTA IN MEP" IN REALTA' CREA IL PROFILO DI TESORERIA
    '**************************************************************************
    Public Sub EsportaVMep(ByRef DataInizio As Date)

        ' Nothing is written to the sheet when IsNt reports Id_Progetto unset, and the same holds
        ' for DataInizio just below; both checks run before the recordset is opened.
        If IsNt(Id_Progetto) = True Then
            Exit Sub
        End If
        If IsNt(DataInizio) = True Then
            Exit Sub
        End If
        rrD = 0
        MyXl.Application.Visible = True

        Dim i, riga, Colonnainiziale, ColonnaFinale, m As Integer
        Dim conto As Double
        Dim DataCorrente As Date
        '-----------------
        'intestazione
        '-----------------
        FocusSheet("Introiti")
        ' Selecting every cell makes the two font blocks below apply to the whole active sheet.
        ' All Application.cells writes in this routine also address the active sheet, which is the
        ' one in focus after the FocusSheet call above.
        MyXl.Application.cells.Select()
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


        ' This block repeats the first and adds Size 8, so the whole sheet ends up in 8-point
        ' Times New Roman.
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


        ' Only accounts with idmastro = 1 whose contoreport does not end in ".0" are read, ordered
        ' by contoreport. That order becomes the row order of the sheet. rrcd1 stays open through
        ' the whole loop.
        rrcd1.Open("select * from conti where not contoreport like '%.0' and idmastro = 1 order by contoreport", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        i = 1
        Colonnainiziale = 1
        ' Colonnainiziale is 1 here and serves as a row index, so the project short title lands in
        ' B1. Row 2 then receives the six fixed headings in A2:F2.
        MyXl.Application.cells(Colonnainiziale, 2).Value = F_TitoloBreve(Id_Progetto)
        DataCorrente = DataInizio
        MyXl.Application.cells(2, 1).Value = "Budget Item"
        MyXl.Application.cells(2, 2).Value = "Description"
        MyXl.Application.cells(2, 3).Value = "Curr"
        MyXl.Application.cells(2, 4).Value = "Global Budget"
        MyXl.Application.cells(2, 5).Value = "Spent"
        MyXl.Application.cells(2, 6).Value = "Unspent"

        i = 7


        Colonnainiziale = 2

        ' Header dates start from 31 January of AnnoPrev, not from DataInizio, and Colonnainiziale
        ' now holds 2, the header row. Each of the twelve blocks writes one date with colour index
        ' 37 and advances i by two, leaving the cell to its right blank. Dates therefore fall in
        ' columns 7, 9, ..., 29, and i ends at 30.
        DataCorrente = DateSerial(AnnoPrev, 1, 31)
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.cells(Colonnainiziale, i).Value = DataCorrente
        i = i + 1
        ' DateSerial with day 0 returns the last day of the month before the one given, so adding
        ' 2 to the month yields the end of the following month. For example, 31 Jan 2024 gives
        ' DateSerial(2024, 3, 0) = 29 Feb 2024. A month value of 13 rolls into the next year, so
        ' 30 Nov gives 31 Dec.
        DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)

        i = i + 1
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.cells(Colonnainiziale, i).Value = DataCorrente
        i = i + 1
        DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)

        i = i + 1
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.cells(Colonnainiziale, i).Value = DataCorrente
        i = i + 1
        DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)

        i = i + 1
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.cells(Colonnainiziale, i).Value = DataCorrente
        i = i + 1
        DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)

        i = i + 1
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.cells(Colonnainiziale, i).Value = DataCorrente
        i = i + 1
        DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)

        i = i + 1
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.cells(Colonnainiziale, i).Value = DataCorrente
        i = i + 1
        DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)

        i = i + 1
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.cells(Colonnainiziale, i).Value = DataCorrente
        i = i + 1
        DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)

        i = i + 1
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.cells(Colonnainiziale, i).Value = DataCorrente
        i = i + 1
        DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)

        i = i + 1
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.cells(Colonnainiziale, i).Value = DataCorrente
        i = i + 1
        DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)

        i = i + 1
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.cells(Colonnainiziale, i).Value = DataCorrente
        i = i + 1
        DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)

        i = i + 1
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.cells(Colonnainiziale, i).Value = DataCorrente
        i = i + 1
        DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)

        i = i + 1
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.cells(Colonnainiziale, i).Select()
        MyXl.Application.cells(Colonnainiziale, i).Value = DataCorrente
        i = i + 1


        '-------------------------------------
        'inizio righe
        '-------------------------------------

        Riga = 7
        ColonnaFinale = Riga + 1

        Memory = ""

        'inizio righe
        While rrcd1.EOF = False
            ' The handler is armed on each pass. Any runtime error inside the loop shows its
            ' message at L0, and Resume Next continues with the following statement, so a failed
            ' lookup leaves that cell unchanged and the export goes on. Statements before the loop
            ' are not covered by this handler.
            On Error GoTo L0
            conto = rrcd1.Fields("idconto").Value
            m = 0

            i = 0

            ' Riga starts at 7, so the first account goes to row 8 and rows 3 to 7 stay empty
            ' below the headings.
            Riga = Riga + 1
            i = i + 1
            MyXl.Application.cells(Riga, i).Select()
            MyXl.Application.cells(Riga, i).Value = rrcd1.Fields("ContoReport").Value

            i = i + 1
            MyXl.Application.cells(Riga, i).Value = rrcd1.Fields("nomeconto").Value


            i = i + 1
            ' Column C shows the description from the valute table for the currency that
            ' F_ValutaReport returns for the project, so it is the same on every row. Columns D to
            ' F, under Global Budget, Spent and Unspent, are not filled by this routine.
            MyXl.Application.cells(Riga, i).Value = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto))


            ' The cell selected here is the currency cell, so colour index 37 marks column C of
            ' each account row.
            MyXl.Application.cells(Riga, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            ' Data pairs fill columns 7 to 30, two columns per date, each pair under the header
            ' date in columns 7, 9, up to 29.
            i = 7
            ' Row dates begin from DataInizio and step by the same end-of-next-month rule as the
            ' header. With DataInizio equal to 31 Jan of AnnoPrev, the twelve row dates match the
            ' header dates. A DataInizio of 15 March gives 15 March, then 30 April, 31 May, and so
            ' on.
            DataCorrente = DataInizio
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)
            i = i + 1
            ' Both columns of a pair get the result of the same F_VenditeMese(conto, date) call,
            ' so each value is computed twice and the two cells hold equal figures.
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)


            i = i + 1
            ' Each later pair moves i to the next odd column and the date to the end of the
            ' following month; the twelfth pair ends in column 30.
            DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)
            MyXl.Application.cells(Riga, i).Select()
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)
            i = i + 1
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)


            i = i + 1
            DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)
            MyXl.Application.cells(Riga, i).Select()
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)
            i = i + 1
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)


            i = i + 1
            DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)
            i = i + 1
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)


            i = i + 1
            DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)
            i = i + 1
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)


            i = i + 1
            DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)
            i = i + 1
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)


            i = i + 1
            DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)
            i = i + 1
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)


            i = i + 1
            DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)
            i = i + 1
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)


            i = i + 1
            DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)
            i = i + 1
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)


            i = i + 1
            DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)
            i = i + 1
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)


            i = i + 1
            DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)
            i = i + 1
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)


            i = i + 1
            DataCorrente = DateSerial(Year(DataCorrente), Month(DataCorrente) + 2, 0)
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)
            i = i + 1
            MyXl.Application.cells(Riga, i).Value = F_VenditeMese(conto, DataCorrente)

            ' MoveNext must remain the last step of each pass; without it the loop would keep
            ' writing the same account on ever-new rows and never reach EOF.
            rrcd1.MoveNext()
        End While

        Riga = Riga + 1
        Close_rrcd()
        ' Exit Sub keeps control from falling into L0 after a normal finish. Otherwise a message
        ' would be shown and Resume Next would run with no error active, which is itself a runtime
        ' error.
        Exit Sub
L0:
        ' The message carries only Err.Description, without the account or column that failed, and
        ' processing then resumes after the failing statement.
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Module
