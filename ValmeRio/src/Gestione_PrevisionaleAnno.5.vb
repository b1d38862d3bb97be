' Loads the forecast rows of the current project and year into DataGridAtt and lays the grid out.
' Ridimensiona builds one SELECT over Previsionaleanno, joined to the budget table named in
' NomeTabellaBudget and to the account, site, currency and contribution-type tables. It fills a
' new DataTable through the shared cs connection and Command0t command, then binds it to the grid
' through a BindingSource. Headers, widths, formats and visibility are then set by column
' position, so the SELECT column order and the layout indexes must stay in step.
Imports VB = Microsoft.VisualBasic

Partial Friend Class Gestione_PrevisionaleAnno
    Inherits System.Windows.Forms.Form


    Private Sub Ridimensiona()
        On Error Resume Next

        ' With no year entered, the method returns before querying, so the grid keeps whatever it
        ' showed before.
        If IsNt(anno.Text) = True Then Exit Sub


        sql = "SELECT "
        sql = sql & vbCrLf & " A.IdAutonumber, "
        sql = sql & vbCrLf & " A.IdProposta, "
        sql = sql & vbCrLf & " CO.contoreport, "
        sql = sql & vbCrLf & " A.Anno, "
        sql = sql & vbCrLf & " A.IdConto, "
        sql = sql & vbCrLf & " tipocontributo.tipocontributo, "
        sql = sql & vbCrLf & " elencosedi.città, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " A.Tasso, "
        sql = sql & vbCrLf & " A.Mese1, "
        sql = sql & vbCrLf & " A.Mese2, "
        sql = sql & vbCrLf & " A.Mese3, "
        sql = sql & vbCrLf & " A.Mese4, "
        sql = sql & vbCrLf & " A.Mese5, "
        sql = sql & vbCrLf & " A.Mese6, "
        sql = sql & vbCrLf & " A.Mese7, "
        sql = sql & vbCrLf & " A.Mese8, "
        sql = sql & vbCrLf & " A.Mese9, "
        sql = sql & vbCrLf & " A.Mese10, "
        sql = sql & vbCrLf & " A.Mese11, "
        sql = sql & vbCrLf & " A.Mese12, "
        ' Totale is the plain SQL sum of the twelve monthly columns, so under SQL null rules one
        ' null month makes the whole total null.
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & " A.Mese1+ "
        sql = sql & vbCrLf & " A.Mese2+ "
        sql = sql & vbCrLf & " A.Mese3+ "
        sql = sql & vbCrLf & " A.Mese4+ "
        sql = sql & vbCrLf & " A.Mese5+ "
        sql = sql & vbCrLf & " A.Mese6+ "
        sql = sql & vbCrLf & " A.Mese7+ "
        sql = sql & vbCrLf & " A.Mese8+ "
        sql = sql & vbCrLf & " A.Mese9+ "
        sql = sql & vbCrLf & " A.Mese10+ "
        sql = sql & vbCrLf & " A.Mese11+ "
        sql = sql & vbCrLf & " A.Mese12) as Totale, "

        ' Revisions 1 to 5 pick BudgetRevised1 to BudgetRevised5 on both branches. Otherwise the
        ' report currency decides: for example, N_revisione = 0 with F_ValutaReport returning 1001
        ' gives BudgetApproved, and any other currency gives Budgetproposal.
        If F_ValutaReport(Id_Progetto) = 1001 Then
            Select Case N_revisione
                Case 1
                    sql = sql & vbCrLf & " C.BudgetRevised1 as Budget, "
                Case 2
                    sql = sql & vbCrLf & " C.BudgetRevised2 As Budget, "
                Case 3
                    sql = sql & vbCrLf & " C.BudgetRevised3 As Budget, "
                Case 4
                    sql = sql & vbCrLf & " C.BudgetRevised4 As Budget, "
                Case 5
                    sql = sql & vbCrLf & " C.BudgetRevised5 As Budget, "
                Case Else
                    sql = sql & vbCrLf & " C.BudgetApproved As Budget, "
            End Select
        Else
            Select Case N_revisione
                Case 1
                    sql = sql & vbCrLf & " C.BudgetRevised1 as Budget, "

                Case 2
                    sql = sql & vbCrLf & " C.BudgetRevised2 As Budget, "
                Case 3
                    sql = sql & vbCrLf & " C.BudgetRevised3 As Budget, "
                Case 4
                    sql = sql & vbCrLf & " C.BudgetRevised4 As Budget, "
                Case 5
                    sql = sql & vbCrLf & " C.BudgetRevised5 As Budget, "
                Case Else

                    sql = sql & vbCrLf & " C.Budgetproposal As Budget, "
            End Select
        End If

        sql = sql & vbCrLf & " REC.contoreport AS Recupero, "
        sql = sql & vbCrLf & " A.DescrizioneAttività , "
        sql = sql & vbCrLf & " A.idrisorsa,"


        sql = sql & vbCrLf & " A.IdValuta, "
        sql = sql & vbCrLf & " A.IdContoRec, "
        sql = sql & vbCrLf & " a.idsedecompetenza"

        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & " Previsionaleanno as A "


        ' Left joins keep every forecast row even when no budget line, account, recovery account,
        ' site, currency or contribution type matches; those columns then come back null.
        sql = sql & vbCrLf & " left join " & NomeTabellaBudget & " as C "
        sql = sql & vbCrLf & " on a.idconto = C.idconto "
        sql = sql & vbCrLf & " left join CONTI as CO  on a.idconto = CO.idconto "
        sql = sql & vbCrLf & " left join CONTI as REC  on a.idcontoRec = Rec.idconto "
        sql = sql & vbCrLf & " left JOIN elencosedi ON A.Idsedecompetenza = elencosedi.Idsede  "
        sql = sql & vbCrLf & " left JOIN valute ON A.IdValuta = valute.Id  "
        sql = sql & vbCrLf & " left JOIN tipocontributo ON A.Idrisorsa = tipocontributo.IdTipoContributo  "
        ' The project id, the year and C_Conto are concatenated into the SQL text. Val reads only
        ' the leading number, so a year box holding "3a" filters on 3.
        sql = sql & vbCrLf & " where A.IdProposta = " & Id_Progetto

        If IsNt(anno.Text) = False Then

            sql = sql & vbCrLf & " and anno= " & Val(anno.Text)

        End If

        If IsNt(C_Conto) = False Then
            sql = sql & vbCrLf & " and A.idconto = " & C_Conto


        End If

        sql = sql & vbCrLf & " Order by "
        sql = sql & vbCrLf & " CO.contoreport, "
        sql = sql & vbCrLf & " A.Anno, "
        sql = sql & vbCrLf & " tipocontributo.tipocontributo, "
        sql = sql & vbCrLf & " elencosedi.città, "
        sql = sql & vbCrLf & " valute.Descrizione "

        ' Up to here, errors in building the text were ignored; from here on, a failure jumps to
        ' Errore.
        On Error GoTo Errore


        Apri_Cs()

        Dim bs As BindingSource
        ' A fresh DataTable on each call replaces the rows bound by the previous load.
        DAttività = New DataTable

        Command0t = cs.CreateCommand

        Command0t.CommandText = sql
        ' The exact query text is kept so the grid contents can be exported with the same SQL.
        StringaExportDataGridAtt = Command0t.CommandText

        DAttività.Clear()
        DAttività.Load(Command0t.ExecuteReader)
        Command0t.Dispose()

        DataGridAtt.InitializeLifetimeService()
        bs = New BindingSource(DAttività, Nothing)

        DataGridAtt.ReadOnly = False
        DataGridAtt.DataSource = bs

        If (DataGridAtt.DataSource IsNot Nothing) Then
            For Each column As DataGridViewColumn In DataGridAtt.Columns
                ' Each header is wrapped in an auto-filter header cell built from the existing
                ' one, so its text and style carry over.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2F, System.Drawing.GraphicsUnit.Pixel)


            Next
        End If

        DataGridAtt.RowTemplate.Height = 19

        ' The data is already held in the DataTable, so the connection can close while the grid
        ' stays bound.
        Cs_close(cs, Command0t)
        With DataGridAtt
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
        End With

        ''alters the columns layout
        DataGridAtt.ReadOnly = True
        ' The per-column flag is set as well, so no single column stays editable.
        For i = 0 To DataGridAtt.Columns.Count - 1
            DataGridAtt.Columns(i).ReadOnly = True
        Next

        ' Positions follow the SELECT: 0 IdAutonumber, 2 account, 3 Anno, 5 contribution type, 6
        ' city, 7 currency, 8 Tasso, 9 to 20 months, 21 Totale, 22 Budget, 23 Recupero, 24
        ' activity, and 25 to 28 the hidden id columns.
        With DataGridAtt

            .Columns(0).HeaderText = "Id*"
            .Columns(0).Visible = False
            .Columns(1).HeaderText = "Id Proposta*"
            .Columns(1).Visible = False
            .Columns(2).HeaderText = "Budget Line"

            .Columns(2).Width = 100

            .Columns(3).HeaderText = "Anno"
            .Columns(3).Width = 50
            .Columns(4).Visible = False


            .Columns(5).Width = 90
            .Columns(6).Width = 120
            .Columns(7).HeaderText = "Curr"

            .Columns(7).Width = 50

            ' Columns 8 to 22 are the numeric ones: rate, the twelve months, Totale and Budget.
            For i = 8 To 22
                .Columns(i).Width = 80
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGridAtt.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Next

            .Columns(23).Visible = False
            .Columns(23).HeaderText = "Recupero"

            .Columns(24).HeaderText = "Attivita"


            .Columns(24).Width = 220

        End With


        For i = 25 To DataGridAtt.Columns.Count - 1
            DataGridAtt.Columns(i).Visible = False
        Next

        ' Set after the loop, so the rate shows four decimals in place of the two given to the
        ' other amounts.
        DataGridAtt.Columns(8).DefaultCellStyle.Format = "#,##0.0000"

        ' PosStartt and PosDgvt are positions kept from earlier; they may exceed the new row count
        ' or the grid may be empty, so failures from here on are skipped.
        On Error Resume Next
        DataGridAtt.FirstDisplayedScrollingRowIndex = PosStartt

        ' The first shown row, row 0 and the remembered row are each deselected, so no row looks
        ' selected after a reload.
        DataGridAtt.Rows(DataGridAtt.FirstDisplayedScrollingRowIndex).Selected = False
        DataGridAtt.Rows(0).Selected = False

        DataGridAtt.Rows(PosDgvt).Selected = False
        ' Leaves before the handler so that a successful load does not show a message.
        Exit Sub
' After showing the message, the connection is closed and the layout steps are skipped
' after a failed load.
Errore:
        MsgBox(Err.Description)
        Resume Chiudi
Chiudi:
        On Error Resume Next
        ' Errors are ignored here so a failing close cannot re-enter the handler.
        Cs_close(cs, Command0t)


    End Sub

End Class
