' Builds SQL Server query text and writes query results into Excel sheets for a project's budget
' reports. The two export routines pick a sheet and write its header through Intesta. They then
' assemble a SELECT filtered on the global Id_Progetto, which is widened by union filter text when
' S_Unione is set, pass it to ExportRsetInXls with start cell A5, and reshape the result on the
' sheet. The three string builders return subquery fragments that sum DareRendiconto minus
' AvereRendiconto for the IDConto of the current budget-table row, skipping any transaction that
' also has a row on the closing or opening accounts. The routines read shared state (MyXl,
' NomeContabilità, Id_Progetto, S_Unione, Stringa_Unione, DataRep, N_RigheRset), so it must be set
' before they are called.
Partial Module FunzioniXlsBudget
    Public Sub EsportaStTemplateAssets(ByRef DCInterim As Integer, ByRef DataAvvio As DateTime, _
        ByRef DataClose As DateTime, ByRef DataInizio As DateTime, ByRef DataFine As DateTime, _
        ByRef C_periodo As Short, ByRef N_revisione As Integer, ByRef DcValuta As String, ByRef _
        Nome_tabella As String, ByRef Option5 As Boolean, ByRef DateArray() As DateTime)
        ' Any error shows its description in a message box, and Resume Next then carries on with
        ' the statement after the one that failed. A failed query therefore does not stop the
        ' later sheet steps.
        On Error GoTo MyErr
        Azzera()
        MyXl.Application.Visible = True
        Col = 0
        Rig = 0
        MyXl.Application.Visible = False
        MyXl.Application.Visible = True
        ' The sheet is selected before Intesta runs, so the header is written on the Assets sheet
        ' rather than on whichever sheet was active.
        MyXl.Application.Worksheets("Assets").Select()
        FocusSheet("Assets")
        Intesta(DCInterim, DataAvvio, DataClose, DataInizio, DataFine, C_periodo, N_revisione, DcValuta, DateArray)
        ' Row 5 matches the A5 start cell passed to ExportRsetInXls further down.
        Rig = 5
        Stringa = ""
        ' The twelve aliased columns land in A through L, in the order written here. Amount is
        ' column 11 (K), Euro is column 12 (L) and Project is column 4 (D); the subtotal call
        ' below depends on these positions.
        sql = "SELECT TOP (100) PERCENT"
        sql = sql & vbCrLf & "        Cespiti.NumeroTransazione AS [Rcd Nr], "
        sql = sql & vbCrLf & "        elencosedi.Città AS Branch, "
        sql = sql & vbCrLf & "        Cespiti.DataAcquisto AS [Purchase At],"
        sql = sql & vbCrLf & "        progetti.TitoloBreve AS Project, "
        sql = sql & vbCrLf & "        elencosedi_1.Città AS Field, "
        sql = sql & vbCrLf & "        conti.ContoReport As [B Line], "
        sql = sql & vbCrLf & "        conti.NomeConto as Account, "
        sql = sql & vbCrLf & "        Contatti.NomeSocietà AS Supplier,"
        sql = sql & vbCrLf & "        Cespiti.Descrizione as Description, "
        sql = sql & vbCrLf & "        valute.Descrizione AS Curr, "
        sql = sql & vbCrLf & "        Cespiti.Importo AS Amount, "
        sql = sql & vbCrLf & "        Cespiti.Euro As Euro"
        sql = sql & vbCrLf & " FROM  Cespiti "
        ' Because these are inner joins, an asset row whose project, branch, field, account or
        ' currency has no match is left out of the sheet. Only the supplier join is outer, so a
        ' missing supplier just leaves the Supplier cell empty.
        sql = sql & vbCrLf & "      INNER JOIN  progetti ON Cespiti.IdProgetto = progetti.ID "
        sql = sql & vbCrLf & "      INNER JOIN  elencosedi ON Cespiti.IdSede = elencosedi.IdSede "
        sql = sql & vbCrLf & "      INNER JOIN  elencosedi AS elencosedi_1 ON Cespiti.IdField = elencosedi_1.IdSede "
        sql = sql & vbCrLf & "      LEFT OUTER JOIN  Contatti ON Cespiti.IDContatto = Contatti.IdContatto "
        sql = sql & vbCrLf & "      INNER JOIN  conti ON Cespiti.IDConto = conti.IdConto "
        sql = sql & vbCrLf & "      INNER JOIN  valute ON Cespiti.IdValuta = valute.Id"
        ' The project filter is added only when Id_Progetto has a value. Without one, every asset
        ' is listed.
        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " where " & "(Cespiti.idprogetto = " & Id_Progetto
            Dim StringaU As String
            ' The shared union filter is written against the Conti table name, so that name is
            ' swapped for Cespiti before the text is reused here.
            StringaU = Replace(Stringa_UnioneC, "Conti", "Cespiti")
            If S_Unione = True Then
                ' The union text goes inside the parentheses opened with the project condition, so
                ' the closing parenthesis below wraps both.
                sql = sql & vbCrLf & StringaU
            End If
            sql = sql & vbCrLf & " )  "
        End If
        ' Rows are sorted by Project first because the subtotal call groups on the Project column.
        ' It starts a new group each time the value changes, so unsorted rows would give split
        ' groups.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " Project, "
        sql = sql & vbCrLf & " DataAcquisto"
        ExportRsetInXls("A5", sql)
        Dim ArrConSommeSub As Integer()
        Erase ArrConSommeSub
        ' The list holds the 1-based column numbers to total: 11 (Amount) and 12 (Euro).
        ReDim ArrConSommeSub(0 To 1)
        ArrConSommeSub(0) = 11
        ArrConSommeSub(1) = 12
        If IsNt(N_RigheRset) = False Then
            ' The range starts at row 4 and reaches N_RigheRset + 6. For example, 10 rows gives
            ' A4:L16.
            Stringa = "A4" & ":" & "L" & N_RigheRset + 6
            MyXl.Application.Visible = True
            MyXl.Application.Range(Stringa).Select()
            ' Excel's Range.Subtotal groups on column 4 (Project), applies Sum to columns 11 and
            ' 12, and passes True to replace any existing subtotals. Each project gets its own
            ' total row for Amount and Euro.
            MyXl.Application.Selection.SUBTOTAL(4, Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, _
                ArrConSommeSub, True)
        End If
        ' Excel is hidden again once the sheet is finished.
        MyXl.Application.Visible = False
Exit Sub
MyErr:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Public Function F_EstraiSpesoInterim(ByRef N_Interim As Short, ByRef DateArray() As _
        DateTime, ByRef Option5 As Boolean, ByRef NomeTabellaBudget As String, ByVal _
        DataFine As DateTime) As String
        ' Returns one extra select-list column per interim period, each starting with a comma so
        ' the text can be appended after an existing select list. If N_Interim is 0, the loop does
        ' not run and the result is empty.
        Dim DataInizioI As DateTime
        F_EstraiSpesoInterim = ""
        For N = 0 To (N_Interim - 1)
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & ", "
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & "("
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) As Spese "
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " FROM " & NomeContabilità & " "
            ' The subquery is correlated: it sums only ledger rows whose IDConto equals the
            ' IDConto of the current row of the budget table. The caller's outer FROM must
            ' therefore name NomeTabellaBudget.
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " and "
            ' Option5 picks which ledger date column decides whether a movement falls inside the
            ' period: DataReport or datatransazione.
            If Option5 = True Then
                F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " DataReport "
            Else
                F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " datatransazione "
            End If
            ' Period 0 starts on DateArray(17). Every later period starts the day after the
            ' previous period's end. DateSerial rolls day overflow into the next month, so an end
            ' of 31 March gives a start of 1 April.
            If N = 0 Then
                DataInizioI = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
            Else
                DataInizioI = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
            End If
            Dim Datafine1 As DateTime
            Datafine1 = DateArray(N)
            ' A period's end is capped at DataFine. For example, with DateArray(1) = 30 June and
            ' DataFine = 15 May, the second period covers 1 April to 15 May. If DataFine falls
            ' before the period's start, BETWEEN matches nothing.
            If DataFine < Datafine1 Then
                Datafine1 = DataFine
            End If
            ' BETWEEN includes both end dates. The day-after start for the next period stops a
            ' boundary date from being counted twice.
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " " & " between " & _
                StringaData(DataInizioI)
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " and " & StringaData(Datafine1)
            ' The NOT EXISTS drops every line of a transaction (same NumeroTransazione and idsede)
            ' when any line of it posts to the closing-E, closing-P or opening account. Whole
            ' closing and opening entries are thereby left out of the spend.
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " and (NOT EXISTS"
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " (SELECT  NumeroTransazione " & _
                "FROM  " & NomeContabilità & " AS B "
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & "  WHERE"
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " B.NumeroTransazione = " & _
                NomeContabilità & ".NumeroTransazione"
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " and B.idsede = " & NomeContabilità & _
                ".idsede"
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " and ("
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " b.idconto = " & _
                Id_contoChiusuraE()
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " or"
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " b.idconto = " & _
                Id_contoChiusuraP()
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " or"
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " b.idconto = " & _
                Id_contoApertura()
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " )))  "
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " )"
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & "  "
            ' Columns are named Spese1 to SpeseN, one higher than the loop index. A period with no
            ' matching rows yields NULL, because SUM over no rows is NULL.
            F_EstraiSpesoInterim = F_EstraiSpesoInterim & vbCrLf & " As Spese" & N + 1
        Next
    End Function
    Function F_EstraiSpesoTotale(ByRef C As String, ByRef DataInizio As DateTime, ByVal DataFine As DateTime, ByRef Option5 As _
            Boolean, ByRef NomeTabellaBudget As String) As String
        ' Same subquery as one interim column, but over the single range DataInizio to DataFine.
        ' The column name is Spese followed by the caller's C text, so C must keep the name unique
        ' in the outer select.
        F_EstraiSpesoTotale = ""
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & ", "
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & "("
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) As Spese "
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " FROM " & NomeContabilità & " "
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " and "
        If Option5 = True Then
            F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " DataReport "
        Else
            F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " datatransazione "
        End If
        ' Both bounds are inclusive, and no capping is applied here. The caller supplies the range
        ' exactly as it should be searched.
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " " & " between " & _
            StringaData(DataInizio)
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " and " & StringaData(DataFine)
        ' Transactions touching the closing or opening accounts are excluded the same way as in
        ' the interim columns, so the total and the interims use the same rule.
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " and (NOT EXISTS"
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " (SELECT  numeroTransazione FROM  " _
            & NomeContabilità & " AS B "
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & "  WHERE"
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " B.NumeroTransazione = " & _
            NomeContabilità & ".NumeroTransazione"
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " and B.idsede = " & NomeContabilità & _
            ".idsede"
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " and ("
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " or"
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " or"
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " b.idconto = " & Id_contoApertura()
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " )))  "
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " )"
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & "  "
        F_EstraiSpesoTotale = F_EstraiSpesoTotale & vbCrLf & " As Spese" & C
    End Function
    Function EstraNonEleggibile(ByRef C_Progetto As Double, ByRef NomeTabellaBudget As String, _
            ByRef Option5 As Boolean) As String
        ' Builds an expression with no leading comma and no alias. It gives the spend on the
        ' budget row's account that falls outside the project's eligible window, meaning before
        ' F_DateStart or after F_DateProroga of C_Progetto. The caller adds the separator and the
        ' column name.
        EstraNonEleggibile = ""
        ' The same subquery appears twice: once in the WHEN test and once in the ELSE. A NULL sum,
        ' with no out-of-window rows, becomes 0 instead of NULL.
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " CASE WHEN "
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & "("
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " FROM " & NomeContabilità & " "
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " where " & NomeContabilità & _
            ".IDConto = " & NomeTabellaBudget & ".IDConto "
        ' The two date tests are joined with OR inside parentheses, so a row counts if it is
        ' either before the start or after the extension date. Rows exactly on either date are
        ' treated as eligible, because the tests are strict.
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " and ("
        If Option5 = True Then
            EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " DataReport "
        Else
            EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " datatransazione "
        End If
        ' F_DateStart and F_DateProroga are evaluated while the string is built, so the dates are
        ' fixed into the SQL text rather than looked up per row.
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " " & " < " & StringaData(F_DateStart(C_Progetto))
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " or "
        If Option5 = True Then
            EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " DataReport "
        Else
            EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " datatransazione "
        End If
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " " & " > " & StringaData(F_DateProroga(C_Progetto))
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & ")"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " and (NOT EXISTS"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " (SELECT NumeroTransazione " & _
            "FROM  " & NomeContabilità & " AS B  "
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & "  WHERE"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " B.NumeroTransazione = " & _
            NomeContabilità & ".NumeroTransazione"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " and B.idsede = " & NomeContabilità & _
            ".idsede"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " and ("
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " or"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " or"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " b.idconto = " & Id_contoApertura()
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " )))  "
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " )"
        ' Any edit to the WHEN subquery must be repeated in the ELSE subquery below, or the NULL
        ' test and the returned value would refer to different row sets.
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " IS NULL THEN 0 ELSE"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & "("
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " FROM " & NomeContabilità & " "
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " where " & NomeContabilità & _
            ".IDConto = " & NomeTabellaBudget & ".IDConto "
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " and ("
        If Option5 = True Then
            EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " DataReport "
        Else
            EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " datatransazione "
        End If
        ' Same window and same Option5 date column as the WHEN test above.
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " " & " < " & StringaData(F_DateStart(C_Progetto))
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " or "
        If Option5 = True Then
            EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " DataReport "
        Else
            EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " datatransazione "
        End If
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " " & " > " & StringaData(F_DateProroga(C_Progetto))
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & ")"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " and (NOT EXISTS"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " (SELECT NumeroTransazione " & _
            "FROM  " & NomeContabilità & " AS B  "
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & "  WHERE"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " B.NumeroTransazione = " & _
            NomeContabilità & ".NumeroTransazione"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " and B.idsede = " & NomeContabilità & _
            ".idsede"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " and ("
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " or"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " or"
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " b.idconto = " & Id_contoApertura()
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " )))  "
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " )"
        ' Closes the CASE. The expression always returns a number, never NULL.
        EstraNonEleggibile = EstraNonEleggibile & vbCrLf & " END "
    End Function
    Public Sub Exp_StdPD(ByRef DCInterim As Integer, ByRef DataAvvio As DateTime, ByRef DataClose As DateTime, ByRef DataInizio As DateTime, ByRef _
        DataFine As DateTime, ByRef C_periodo As Short, ByRef N_revisione As Integer, ByRef _
        DcValuta As String, ByRef Nome_tabella As String, ByRef Option5 As Boolean, ByRef DateArray As System.DateTime())
        ' Errors are reported in a message box and execution resumes at the next statement, as in
        ' the asset export.
        On Error GoTo MyErr
        Azzera()
        MyXl.Application.Visible = True
        FocusSheet("Journal")
        MyXl.Application.Visible = True
        Intesta(DCInterim, DataAvvio, DataClose, DataInizio, DataFine, C_periodo, N_revisione, DcValuta, DateArray)
        ' The date column here is chosen by the shared DataRep flag, not by the Option5 argument.
        TblInput = "Select "

        If DataRep = True Then
            TblInput = TblInput & " " & NomeContabilità & ".DataReport as [Report Date]"
            TblInput = TblInput & ", " & NomeContabilità & ".dataFattura as [Doc. Date]"
        Else
            TblInput = TblInput & " " & NomeContabilità & ".datatransazione as [Rec. Date]"
            TblInput = TblInput & ", " & NomeContabilità & ".dataFattura as [Doc. Date]"
        End If

        ' Rec.Nr joins the transaction number, cast to an 8-character fixed field, with the branch
        ' city, so the same number from two branches stays distinct on the sheet.
        TblInput = TblInput & ", Cast(" & NomeContabilità & ".NumeroTransazione AS Char(8)) +' ' + elencosedi.Città" & " as [Rec.Nr.]"
        TblInput = TblInput & ", conti.ContoReport ,conti.Nomeconto "      '09/05/2018 inserita colonna nomeconto
        TblInput = TblInput & ", contatti.nomesocietà as [Name]"

        ' Both branches add two columns, so the column count is the same either way. Column G (the
        ' 7th) holds the project title for partitadoppiaextra and a blank placeholder otherwise.
        ' The deletion of G after the export relies on this layout.
        If LCase(NomeContabilità) = "partitadoppiaextra" Then
            TblInput = TblInput & vbCrLf & ", progetti.Titolobreve "    '09/05/2018 per avere titolo del progetto
            ' CO.Contoreport is the report account of the source row reached through idorigine,
            ' not the account of the extra-ledger row itself.
            TblInput = TblInput & vbCrLf & ", CO.Contoreport"
        Else
            TblInput = TblInput & vbCrLf & ", ' '"
            TblInput = TblInput & vbCrLf & ", progetti.Titolobreve "    '09/05/2018 per avere titolo del progetto
        End If

        TblInput = TblInput & ", " & NomeContabilità & ".Description"
        TblInput = TblInput & ", " & NomeContabilità & ".Ref_nr"
        TblInput = TblInput & ", valute.Descrizione as currency"
        TblInput = TblInput & ", " & NomeContabilità & ".ImportoDepositi As Debit"
        TblInput = TblInput & ", " & NomeContabilità & ".ImportoPrelievi as Credit"
        TblInput = TblInput & ", " & NomeContabilità & ".DareRendiconto as [Debit Conv.]"
        TblInput = TblInput & ", " & NomeContabilità & ".AvereRendiconto as [Credit Conv.]"
        TblInput = TblInput & ", " & NomeContabilità & ".TassoCambio as Rate"

        ' Conti, valute, contatti and elencosedi are left joins, so a missing lookup only blanks a
        ' cell. The project join below is inner, so rows without a matching project are dropped.
        TblInput = TblInput & " FROM " & NomeContabilità & ""
        TblInput = TblInput & " left join conti on " & NomeContabilità & ".idconto = conti.idconto"
        TblInput = TblInput & " left join valute on " & NomeContabilità & ".idValuta = valute.id"
        TblInput = TblInput & " left join contatti on " & NomeContabilità & ".idcontatto = contatti.idcontatto"
        TblInput = TblInput & " left join elencosedi on " & NomeContabilità & ".idsede = elencosedi.idsede"

        If LCase(NomeContabilità) = "partitadoppiaextra" Then
            ' For partitadoppiaextra, the project is taken from the partitadoppia row that
            ' idorigine points to. It is not read from the extra table's own idprogettorendiconto.
            TblInput = TblInput & " INNER JOIN partitadoppia AS PE ON PE.IDTransazione = " & NomeContabilità & ".idorigine "
            TblInput = TblInput & " INNER JOIN progetti ON PE.idprogettorendiconto = progetti.ID"
            TblInput = TblInput & " INNER JOIN conti CO on PE.idconto = CO.idconto"
        Else
            TblInput = TblInput & " INNER JOIN progetti ON " & NomeContabilità & ".idprogettorendiconto = progetti.ID"
        End If

        TblInput = TblInput & " WHERE"
        ' This date filter uses the same column as the first select column and as the sort below,
        ' so the sheet's first column matches the filter.
        TblInput = TblInput & " (" & NomeContabilità & "."
        If DataRep = True Then
            TblInput = TblInput & "DataReport"
        Else
            TblInput = TblInput & "datatransazione"
        End If
        TblInput = TblInput & ""
        TblInput = TblInput & " Between"
        TblInput = TblInput & StringaData(DataInizio)
        TblInput = TblInput & " And"
        TblInput = TblInput & StringaData(DataFine)
        TblInput = TblInput & " )"

        TblInput = TblInput & " And"

        TblInput = TblInput & " ("
        ' Id_Progetto is concatenated into the text, so the global must hold a value when this
        ' runs. Stringa_Unione is appended inside the same parentheses, so the union condition is
        ' grouped with the project test and then ANDed with the date range.
        TblInput = TblInput & " " & NomeContabilità + ".idprogettorendiconto =" & Id_Progetto
        If S_Unione = True Then
            TblInput = TblInput & Stringa_Unione
        End If
        TblInput = TblInput & " )"

        TblInput = TblInput & " order by"
        TblInput = TblInput & " " & NomeContabilità + "."
        If DataRep = True Then
            TblInput = TblInput & "DataReport"
        Else
            TblInput = TblInput & "datatransazione"
        End If

        ' After the date, rows sort by transaction number so all lines of a transaction sit
        ' together. Within a transaction, the largest ImportoDepositi and then the largest
        ' DareRendiconto come first.
        TblInput = TblInput & "," & NomeContabilità & ".NumeroTransazione"
        TblInput = TblInput & ", " & NomeContabilità & ".ImportoDepositi desc"
        TblInput = TblInput & ", " & NomeContabilità & ".DareRendiconto desc"

        ' The start cell A5 leaves rows 1 to 4 for the header written by Intesta.
        ExportRsetInXls("A5", TblInput)

        If LCase(NomeContabilità) <> "partitadoppiaextra" Then
            'altrimenti per il partitadoppiaextra cancella la colonna cc back office ( progetto ) e poi viene rimessa con la label
            'poi anche in ExportRsetInXls verranno registrate le colonne con la Carica_stringa_conv
            MyXl.Application.Columns("G:G").Select()
            ' This removes the blank placeholder in column G, so every later column shifts one
            ' place left for the standard ledger.
            MyXl.Application.Selection.Delete()
        End If
        'Conto Righe Reset
        If IsNt(N_RigheRset) = False Then
        End If
        ' Excel is hidden again once the journal sheet is complete.
        MyXl.Application.Visible = False
Exit Sub
MyErr:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
