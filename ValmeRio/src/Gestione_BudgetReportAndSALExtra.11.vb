' Builds the budget-versus-spending summary shown in DataGrid1. An inner query gives one row per
' budget account with ledger sums as Report and Partner, and stores it as a view named for this
' computer. An outer query on that view adds the difference and percentage columns.
' Ridimensiona_riepilogo runs the chain in order: SQL text, view drop and create, reader load,
' grid binding and column layout. Form state (revision number, currency, date boxes, union flag)
' decides the budget column, date column and joins. The grid column indices depend on the
' resulting column order.
Imports ValmeRio.VariabiliComuni

Partial Friend Class Gestione_BudgetReportAndSALExtra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nearly every failure is skipped by Resume Next. The only error reported and acted on is a
    ''' failed view create, which shows the message and exits before the grid is rebound, so the
    ''' grid keeps its previous content.
    ''' </summary>
    Public Sub Ridimensiona_riepilogo()
        On Error Resume Next
        ' This method only ever sets DataRep to True, so once Option51 has been checked the date
        ' filters below test DataReport on later calls as well.
        If Option51.Checked = True Then
            DataRep = True
        End If
        sql = "SELECT  Bg.IDConto, "
        sql = sql & vbCrLf & "  Bg.ContoReport, "
        sql = sql & vbCrLf & "  Bg.NomeConto,"
        sql = sql & vbCrLf & "P.IsoValuta,"

        ' Revision 0 uses BudgetApproved when the currency is 1001 or differs from the project's
        ' report currency, and BudgetProposal otherwise. Revisions 1 to 5 use BudgetRevised1 to
        ' BudgetRevised5. Any other value adds no column before "as Budget", so the view create
        ' below fails and reports the error.
        Select Case N_revisione
            Case 0
                If Id_Valuta = 1001 Or Id_Valuta <> ValutaIdeale.F_ValutaReport(Id_Progetto) Then
                    sql = sql & vbCrLf & "  Bg.BudgetApproved  "
                Else
                    sql = sql & vbCrLf & "  Bg.BudgetProposal  "
                End If
            Case 1
                sql = sql & vbCrLf & "  Bg.BudgetRevised1  "
            Case 2
                sql = sql & vbCrLf & "  Bg.BudgetRevised2  "
            Case 3
                sql = sql & vbCrLf & "  Bg.BudgetRevised3  "
            Case 4
                sql = sql & vbCrLf & "  Bg.BudgetRevised4  "
            Case 5
                sql = sql & vbCrLf & "  Bg.BudgetRevised5  "
        End Select
        sql = sql & vbCrLf & "as Budget,  "

        ' Report sums DareRendiconto minus AvereRendiconto over ledger rows of the same account.
        ' It skips every row whose transaction (same NumeroTransazione and idsede) has a line on
        ' the opening account or on either closing account.
        sql = sql & vbCrLf & "(select Sum(DareRendiconto-AvereRendiconto) AS Report "
        sql = sql & vbCrLf & "FROM " & NomeContabilità & " P Where P.idconto= Bg.idconto "
        sql = sql & vbCrLf & " and  ((NOT EXISTS("
        sql = sql & vbCrLf & "SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & " " &
                " WHERE"
        sql = sql & vbCrLf & "(B.NumeroTransazione =p.NumeroTransazione"
        sql = sql & vbCrLf & "and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "and ("
        sql = sql & vbCrLf & "B.Idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or B.Idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or B.Idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "))))  "
        ' The range applies only when both date boxes hold a value. It tests DataReport when
        ' DataRep is set and datatransazione otherwise, with each bound formatted by StringaData.
        If IsNt(DataFine.Text) = False And IsNt(DataInizio.Text) = False Then
            sql = sql & vbCrLf & " and "
            If DataRep = False Then
                sql = sql & vbCrLf & "datatransazione "
            Else
                sql = sql & vbCrLf & "DataReport "
            End If
            sql = sql & vbCrLf & "between " & StringaData(CDate(DataInizio.Text)) _
                & vbCrLf & " and " & StringaData(CDate(DataFine.Text))

        End If
        sql = sql & vbCrLf & ") AS Report ,"

        ' Partner repeats the Report sum with one extra filter. IdProgettoAdmin is written inside
        ' the SQL text rather than concatenated from a VB value, so the database resolves that
        ' name when the view is created.
        sql = sql & vbCrLf & "(select Sum(DareRendiconto-AvereRendiconto) AS Report "
        sql = sql & vbCrLf & "FROM " & NomeContabilità & " P "
        sql = sql & vbCrLf & "Where P.idconto= Bg.idconto "
        sql = sql & vbCrLf & "AND Not idprogettorendiconto= IdProgettoAdmin"
        sql = sql & vbCrLf & " and  ((NOT EXISTS("
        sql = sql & vbCrLf & "SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & " " &
                " WHERE"

        sql = sql & vbCrLf & "(B.NumeroTransazion" &
            "e =" &
            "p." &
            "NumeroTran" &
            "sazione"
        sql = sql & vbCrLf & "and B.id" &
            "sede =" &
            " P.idsede)"

        sql = sql & vbCrLf & "and ("
        sql = sql & vbCrLf & "B.Idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or B.Idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or B.Idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "))))  "
        ' Kept identical to the Report date filter so that both sums cover the same period.
        If IsNt(DataFine.Text) = False And IsNt(DataInizio.Text) = False Then
            sql = sql & vbCrLf & " and "
            If DataRep = False Then
                sql = sql & vbCrLf & "datatransazione "
            Else
                sql = sql & vbCrLf & "DataReport "
            End If
            sql = sql & vbCrLf & "between " & StringaData(CDate(DataInizio.Text)) _
                & vbCrLf & " and " & StringaData(CDate(DataFine.Text))

        End If
        sql = sql & vbCrLf & ") AS Partner ,"

        sql = sql & vbCrLf & "  Bg.QuotaOng, "
        sql = sql & vbCrLf & "  Bg.QuotaTerzi, "
        sql = sql & vbCrLf & "  Bg.QuotaAltri "
        ' The short project title must also be added to both GROUP BY lists and to the outer
        ' select, or the grouped queries fail.
        If S_Unione Then sql = sql & vbCrLf & " , PR.titolobreve "

        sql = sql & vbCrLf & "FROM " & Nome_tabella & " Bg "
        ' This join only supplies IsoValuta, and it yields one row per movement. The GROUP BY
        ' collapses these to one row per account and currency, and the correlated subqueries are
        ' not affected by the extra rows.
        sql = sql & vbCrLf & "Left Join " & NomeContabilità & " P on P.idconto=  Bg.idconto "
        If S_Unione Then sql = sql & vbCrLf & "Left Join CONTI C ON C.idconto=  Bg.idconto "
        If S_Unione Then sql = sql & vbCrLf & "Left Join Progetti PR on PR.id=  C.idprogetto "

        sql = sql & vbCrLf & "GROUP BY  "
        sql = sql & vbCrLf & "  Bg.IDConto, "
        sql = sql & vbCrLf & "  Bg.ContoReport, "
        sql = sql & vbCrLf & "  P.IsoValuta, "

        ' Must name the same budget column as the select above. Case 0 applies the same currency
        ' test in nested form, so a change to one must be repeated in the other.
        Select Case N_revisione
            Case 0
                If Id_Valuta = 1001 Then
                    sql = sql & vbCrLf & "  Bg.BudgetApproved,  "
                Else
                    If Id_Valuta = ValutaIdeale.F_ValutaReport(Id_Progetto) Then
                        sql = sql & vbCrLf & "  Bg.BudgetProposal,  "
                    Else
                        sql = sql & vbCrLf & "  Bg.BudgetApproved, "
                    End If
                End If
            Case 1
                sql = sql & vbCrLf & "  Bg.BudgetRevised1,  "
            Case 2
                sql = sql & vbCrLf & "  Bg.BudgetRevised2,  "
            Case 3
                sql = sql & vbCrLf & "  Bg.BudgetRevised3,  "
            Case 4
                sql = sql & vbCrLf & "  Bg.BudgetRevised4,  "
            Case 5
                sql = sql & vbCrLf & "  Bg.BudgetRevised5,  "
        End Select

        sql = sql & vbCrLf & "  Bg.NomeConto,"
        sql = sql & vbCrLf & "  Bg.QuotaOng, "
        sql = sql & vbCrLf & "  Bg.QuotaTerzi, "
        sql = sql & vbCrLf & "  Bg.QuotaAltri "
        If S_Unione Then sql = sql & vbCrLf & " , PR.titolobreve "
        On Error Resume Next
        ' The view name carries NomePc so each computer has its own view. The drop fails when the
        ' view does not exist yet, and Resume Next skips that error. Sorting is left to the outer
        ' query below. The create goes through cn.Execute, as EseguiSqlComm would clear its error.
        EseguiSqlComm("drop view VisualizzaSal" & NomePc)
        Err.Clear()
        cn.Execute("create view VisualizzaSal" & NomePc _
                                & " as (" & sql & ")")
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Exit Sub
        End If
        ' The outer query reads the per-computer view and derives the display columns from its
        ' Budget, Report and Partner values.
        sql = "SELECT  TOP 100 PERCENT Bg.IDConto, "
        sql = sql & vbCrLf & "ContoReport, "
        sql = sql & vbCrLf & "NomeConto,"
        sql = sql & vbCrLf & "IsoValuta,"


        sql = sql & vbCrLf & "Budget, "

        sql = sql & vbCrLf & "Report ,"

        ' A missing Report counts as zero. For example, a budget of 2000 with no movements gives
        ' 2000, and with a Report of 500 gives 1500.
        sql = sql & vbCrLf & "Case when Report  IS NULL THEN Budget ELSE (Budget - Report)" _
                                                          & " END AS Diff,"

        ' Report divided by Budget times 100, so 500 of 2000 gives 25. A zero budget gives 0
        ' instead of dividing by zero, and a null Report leaves the result null.
        sql = sql & vbCrLf & "Case when Budget  = 0 THEN 0 ELSE ((Report)/(" _
                                                                      & " Budget)*100 )" _
                                                                      & "" _
                                                                      & " END AS [Perc Done],"

        ' Accounts with no qualifying movements show 0 instead of an empty cell.
        sql = sql & vbCrLf & "Case when Partner IS NULL THEN 0  ELSE Partner END AS [Partner],"
        sql = sql & vbCrLf & "QuotaOng, "
        sql = sql & vbCrLf & "QuotaTerzi, "
        sql = sql & vbCrLf & "QuotaAltri "
        If S_Unione Then sql = sql & vbCrLf & " , titolobreve "
        sql = sql & vbCrLf & "FROM VisualizzaSal" & NomePc & "  Bg "
        ' Every output column is listed here, so only rows identical in all of them are merged.
        sql = sql & vbCrLf & "GROUP BY  "
        sql = sql & vbCrLf & "IDConto, "
        sql = sql & vbCrLf & "ContoReport, "
        sql = sql & vbCrLf & "IsoValuta, "


        sql = sql & vbCrLf & "Budget, "
        sql = sql & vbCrLf & "Report, "
        sql = sql & vbCrLf & "NomeConto,"
        sql = sql & vbCrLf & "Partner, "
        sql = sql & vbCrLf & "QuotaOng, "
        sql = sql & vbCrLf & "QuotaTerzi, "
        sql = sql & vbCrLf & "QuotaAltri "
        If S_Unione Then sql = sql & vbCrLf & " , titolobreve "
        ' Rows are ordered by account code, then by project title when S_Unione is set.
        sql = sql & vbCrLf & "ORDER BY   ContoReport"
        If S_Unione Then sql = sql & vbCrLf & " , titolobreve "
        SalvaInTxtComando(sql)

        Apri_Cs()
        Dim TabellaCalcolo1 As DataTable = New DataTable

        ' Command01 is created from cs after Apri_Cs and is passed with it to Cs_close once the
        ' rows are loaded.
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText


        TabellaCalcolo1.Clear()
        ' Load reads every row into the table, so the data stays available after the command is
        ' disposed and the connection closed.
        TabellaCalcolo1.Load(Command01.ExecuteReader())

        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim Sourceq1 As New BindingSource
        Sourceq1.DataSource = TabellaCalcolo1

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = Sourceq1

        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in an auto-filter header cell. This runs after binding,
                ' because the columns only exist once the data source is set.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                column.DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10.2!, Drawing.GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True
        On Error GoTo L0
        On Error Resume Next

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        ' Indices follow the outer select: 0 IDConto, 1 ContoReport, 2 NomeConto, 3 IsoValuta, 4
        ' Budget, 5 Report, 6 Diff, 7 Perc Done, 8 Partner. The three shares come next, then
        ' titolobreve when S_Unione is set.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 120
        DataGrid1.Columns(2).Width = 370
        DataGrid1.Columns(3).Width = 50
        ' The bound is Count minus 3, so 12 columns give indices 4 to 9 and 13 columns give 4 to
        ' 10. Indices from 9 up are hidden below, so the visible formatted amounts are Budget
        ' through Partner.
        For i = 4 To DataGrid1.Columns.Count - 3

            DataGrid1.Columns(i).Width = 95
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i

        ' Perc Done gets the same number format but a narrower column.
        For i = 7 To 7

            DataGrid1.Columns(i).Width = 65
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        ' Only the Budget header changes with the revision; the other headers keep the query's
        ' column names.
        Select Case N_revisione
            Case 0
                DataGrid1.Columns(4).HeaderText = "Budget " & vbCrLf & "Inizio"
            Case 1
                DataGrid1.Columns(4).HeaderText = "1° Rev."
            Case 2
                DataGrid1.Columns(4).HeaderText = "2° Rev."
            Case 3
                DataGrid1.Columns(4).HeaderText = "3° Rev."
            Case 4
                DataGrid1.Columns(4).HeaderText = "4° Rev."
            Case 5
                DataGrid1.Columns(4).HeaderText = "5° Rev."
        End Select
        'nascondo le colonne non utilizzate
        For i = 9 To DataGrid1.Columns.Count - 1

            ' Hides the three share columns and, when present, titolobreve; their values stay in
            ' the bound table.
            DataGrid1.Columns(i).Visible = False
        Next i

        'mando alla posizione precedente
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' When PosDgv1 has a value, the grid scrolls so that row PosStart1 is the first one shown.
        ' An index past the last row raises an error, which Resume Next skips.
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
        End If

        EstraiTassi()

        Exit Sub
' The handler shows the error text and resumes at the statement after the one that failed.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
