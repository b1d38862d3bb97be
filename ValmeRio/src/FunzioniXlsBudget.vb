' Exports a project's movements on the transfer accounts to Excel in two passes, each on its own
' worksheet. The first pass writes totals per currency, month and account group to
' FondiRicevutiInLoco. The second writes each single movement to FondiRicevutiInLocoLista. Each
' pass focuses its sheet, writes the project header through Intesta_Progetto, builds a query in
' the shared VariabiliComuni.sql, lets GestisciExcel.ExportRsetInXls place the result from A8,
' then adds Excel subtotals grouped by currency. The DataRep flag decides, throughout, whether
' DataReport or DataTransazione is shown, grouped, filtered and sorted.
Imports Microsoft.Office.Interop.Excel

Partial Module FunzioniXlsBudget
    Dim N As Integer
    Dim Rig As Double
    Dim Col As Integer
    Dim Ssql As String
    Dim RigaInizio As Integer
    Dim RigaFine As Integer
    Public NCol As Integer

    ''' <summary>
    ''' DateArray is only passed on to Intesta_Progetto. DataFine sets the exclusive upper date
    ''' bound of both queries.
    ''' </summary>
    Public Sub ExpXlsTransf(ByRef N_revisione As Integer,
                       ByRef N_Interim As Integer,
                       ByRef DateArray() As Date,
                       ByVal DataInizio As Date,
                       ByVal DataFine As Date)

        Dim descrizioneValuta As String
        Dim Campidaprint() As Integer
        ' Selecting all cells and then activating A1 leaves the whole sheet selected, with A1
        ' active, before the header is written.
        GestisciExcel.FocusSheet("FondiRicevutiInLoco")
        GestisciExcel.MyXl.Application.Cells.Select()
        GestisciExcel.xlSheet.Range("A1").Activate()

        descrizioneValuta = CaricaValoriControlli.CaricaValore("Valute", "Descrizione", "id", VariabiliComuni.Id_Valuta)

        Per_ExcelBudget.Intesta_Progetto(DateArray, 0)

        ' Summary query: one row per currency, month and account group. Currency is deposits minus
        ' withdrawals and Euro is Dare minus Avere, each summed over the group.
        VariabiliComuni.sql = "Select "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " V.Descrizione,"
        If VariabiliComuni.DataRep = True Then
            ' Style 103 renders the date as dd/mm/yyyy, and its rightmost 7 characters give
            ' mm/yyyy, so all movements of one month fall into one group. The same expression is
            ' repeated in GROUP BY and ORDER BY, and the copies must stay identical for the
            ' grouping to be accepted.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " RIGHT(CONVERT(varchar(10), DataReport, 103), 7) AS Data,"
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " RIGHT(CONVERT(varchar(10), DataTransazione, 103), 7) AS Data,"
        End If

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " C.Dettagli as Conto,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (sum(P.ImportoDepositi)-"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " sum(P.ImportoPrelievi)) as [Currency],"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (sum(P.DareRendiconto)-"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " sum(P.AvereRendiconto))as [Euro]"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM " & VariabiliComuni.NomeContabilità & " AS P"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN gruppicoge AS C ON P.Idgruppo = C.IdGruppo"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
        ' F_ContoInvii is always in the account filter. Each of the other three accounts is OR-ed
        ' in only when IsNt on it returns False, so with all three missing the condition is just
        ' p.idconto = F_ContoInvii.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "( (p.idconto = " & F_ContoInvii()
        If IsNt(F_ContoInviiTraloco()) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  p.idconto = " & F_ContoInviiTraloco()
        End If
        If IsNt(F_ContoInviiDaloco()) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  p.idconto = " & F_ContoInviiDaloco()
        End If
        If IsNt(F_ContoTransfers()) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  p.idconto = " & F_ContoTransfers()
        End If
        ' The parentheses nest as ((accounts) and project) and (date < cutoff), so the project
        ' condition applies to every account alternative.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ") and  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idprogettorendiconto = " & VariabiliComuni.Id_Progetto
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ") and  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (p."
        If VariabiliComuni.DataRep = True Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "DataReport "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "datatransazione "
        End If
        ' The cutoff is strict: movements at or after the value built by
        ' MinoreStringaData(DataFine) are excluded. No lower date bound is added, so the totals
        ' include every earlier movement.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  < " & ModuliUniversali.MinoreStringaData(DataFine)
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GROUP BY "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " V.Descrizione,"
        If VariabiliComuni.DataRep = True Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " RIGHT(CONVERT(varchar(10), DataReport, 103), 7),"
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " RIGHT(CONVERT(varchar(10), DataTransazione, 103), 7) ,"
        End If

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " C.Dettagli"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " V.Descrizione,"
        If VariabiliComuni.DataRep = True Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " RIGHT(CONVERT(varchar(10), DataReport, 103), 7) "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " RIGHT(CONVERT(varchar(10), DataTransazione, 103), 7)"
        End If

        ' The query result is written starting at A8, below the header produced by
        ' Intesta_Progetto.
        GestisciExcel.ExportRsetInXls("A8", VariabiliComuni.sql)

        ' Subtotal columns are positions within the selected range. The summary query yields
        ' Descrizione, Data, Conto, Currency, Euro, so 4 and 5 are the Currency and Euro columns D
        ' and E.
        ReDim Campidaprint(1)

        Campidaprint(0) = 4
        Campidaprint(1) = 5

        GestisciExcel.MyXl.Application.Visible = True
        GestisciExcel.MyXl.Application.Cells(1, 1).select()

        ' Subtotals are added only when IsNt reports a row count after the export.
        If IsNt(N_RigheRset) = False Then
            ' The range runs from row 7, which Excel treats as the label row, to the last exported
            ' row; for example, N_RigheRset = 20 gives A7:F28. Grouping by column 1 inserts a sum
            ' row at each change of currency description, and the sums go below each group.
            ' Replace = True drops earlier subtotals, and no page breaks are added.
            Stringa = "A7:F" & N_RigheRset + 8
            GestisciExcel.MyXl.Application.Range(Stringa).Select()
            GestisciExcel.MyXl.Application.Selection.Subtotal _
            (1, XlConsolidationFunction.xlSum, Campidaprint, True, False, True)
        End If
        GestisciExcel.MyXl.Application.Visible = True

        ' Second pass: the detail list, on its own sheet, with the same header.
        GestisciExcel.FocusSheet("FondiRicevutiInLocoLista")
        GestisciExcel.MyXl.Application.Cells.Select()
        GestisciExcel.xlSheet.Range("A1").Activate()

        ' Both With blocks act on Selection, which is every cell of the list sheet because of the
        ' Cells.Select above. The second block repeats the first and adds size 8.
        With GestisciExcel.MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With GestisciExcel.MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With

        Per_ExcelBudget.Intesta_Progetto(DateArray, 0)

        ' Detail query: there is no GROUP BY, so each row is one movement and the amounts are its
        ' own differences rather than sums.
        VariabiliComuni.sql = "Select "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " V.Descrizione,"
        If VariabiliComuni.DataRep = True Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " DataReport "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " datatransazione "
        End If

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ","
        ' Casting to Char(8) pads the transaction number to eight characters before the site city
        ' is appended. Where no elencosedi row matches, the city is NULL, and under SQL Server's
        ' default concatenation setting the whole column becomes NULL.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Cast(NumeroTransazione AS Char(8)) + ' ' +E.Città as NumeroTransazione,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " p.Description as Conto,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ((P.ImportoDepositi)-"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (P.ImportoPrelievi)) as [Currency],"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ((P.DareRendiconto)-"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (P.AvereRendiconto))as [Euro]"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM " & VariabiliComuni.NomeContabilità & " AS P"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN gruppicoge AS C ON P.Idgruppo = C.IdGruppo"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN elencosedi AS E ON P.Idsede = E.IdSede"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
        ' This is the same account, project and date filter as in the summary query, so the list
        ' matches the totals only while both copies are kept equal.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "( (p.idconto = " & F_ContoInvii()
        If IsNt(F_ContoInviiTraloco()) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  p.idconto = " & F_ContoInviiTraloco()
        End If
        If IsNt(F_ContoInviiDaloco()) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  p.idconto = " & F_ContoInviiDaloco()
        End If
        If IsNt(F_ContoTransfers()) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  p.idconto = " & F_ContoTransfers()
        End If
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ") and  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idprogettorendiconto = " & VariabiliComuni.Id_Progetto
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ") and  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (p."

        If VariabiliComuni.DataRep = True Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "DataReport "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "datatransazione "
        End If

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  < " & ModuliUniversali.MinoreStringaData(DataFine)
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"

        ' Sorting by currency first keeps each currency contiguous, which the Subtotal grouping on
        ' column 1 needs. Date and transaction number then order the rows within each currency.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " V.Descrizione,"

        If VariabiliComuni.DataRep = True Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " DataReport, "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " datatransazione, "
        End If

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " NumeroTransazione"

        GestisciExcel.ExportRsetInXls("A8", VariabiliComuni.sql)

        ReDim Campidaprint(1)

        ' This query yields six columns (Descrizione, date, NumeroTransazione, Conto, Currency,
        ' Euro), so Currency and Euro are columns 5 and 6, and the range widens to G.
        Campidaprint(0) = 5
        Campidaprint(1) = 6

        GestisciExcel.MyXl.Application.Visible = True
        GestisciExcel.MyXl.Application.Cells(1, 1).select()

        If IsNt(N_RigheRset) = False Then
            ' For example, N_RigheRset = 35 gives A7:G43. The same grouping on column 1 produces
            ' one sum row per currency under its movements.
            Stringa = "A7:G" & N_RigheRset + 8
            GestisciExcel.MyXl.Application.Range(Stringa).Select()
            GestisciExcel.MyXl.Application.Selection.Subtotal _
            (1, XlConsolidationFunction.xlSum, Campidaprint, True, False, True)
        End If
        GestisciExcel.MyXl.Application.Visible = True

    End Sub

End Module
