''' <summary>
''' Shows a Windows form for splitting a project's AICS budget across expected results. A grid lists
''' each account with its quantity, price, budget, one Res column per expected result, OtherRes and
''' the remaining Diff, and BudgetVT, BudgetOT and BudgetTT show the budget total, the allocated
''' total and their difference. Loading reads the results count with F_NrRes, may prompt for it and
''' store it in Progetti.idConto1, calls CaricaNuoviContiAICS and then Ridimensiona, which rebuilds
''' the grid query for the current count and ends with CalcolaTotali. Cell events keep the value a
''' cell had before editing in SalvaValore so that edits to computed or reference columns can be
''' undone, while other edits go straight to CONTI or ContiRes before the grid is rebuilt. Changing
''' the count in NrRes saves it and reloads the grid, and the Excel button exports a fuller report
''' with per-result spending from Partitadoppia, heading rows and subtotals, all through shared
''' state such as cn, rrcd1, sql and Id_Progetto.
''' </summary>
Friend Class Gestione_budgetAICS

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Account id (IdConto) of the grid's current row, refreshed on cell enter and on begin-edit.
    ''' </summary>
    Dim C_Conto As Integer
    ''' <summary>
    ''' SQL Server command for the grid query; Ridimensiona recreates it from cs before each reload
    ''' and disposes it after reading.
    ''' </summary>
    Dim Command01 As New SqlClient.SqlCommand
    ''' <summary>
    ''' Index of the grid's current row, captured by the cell events before each edit and reload.
    ''' </summary>
    Dim PosDgv1 As Integer
    ''' <summary>
    ''' Index of the first row shown in the grid's scroll area, captured alongside PosDgv1.
    ''' </summary>
    Dim PosStart1 As Integer
    ''' <summary>
    ''' Text of the last query used to fill the grid, stored by Ridimensiona on each reload.
    ''' </summary>
    Dim StringaExportDataGrid1 As String

    ''' <summary>
    ''' Data source of the grid; Ridimensiona replaces it with a new table on every reload.
    ''' </summary>
    Dim elenco As New DataTable
    ''' <summary>
    ''' Value the current cell had on entering it or starting to edit it, which CellEndEdit puts
    ''' back for cleared cells and protected columns; assigning a DBNull cell to this String raises
    ''' an error that On Error Resume Next in both handlers skips, leaving the earlier value here.
    ''' </summary>
    Dim SalvaValore As String

    ''' <summary>
    ''' Sets captions for the language in Id_LinguaClient: EN, ES, PO and FR have their own texts,
    ''' and any other value falls to the Italian captions; Label21 keeps the same English title in
    ''' all four non-Italian branches.
    ''' </summary>
    Private Sub TraduciForm()
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Nr. Expected results"
                Label2.Text = "Budget Details per act."

                Label21.Text = "Budget AICS By Expted Result"
                Label3.Text = "Total budget"
                Label4.Text = "Difference"

            Case "ES"
                Label1.Text = "Nº. Resultados esperados"
                Label2.Text = "Detalle de Presupuesto por acto."

                Label21.Text = "Budget AICS By Expted Result"
                Label3.Text = "Presupuesto total"
                Label4.Text = "Diferencia"

            Case "PO"
                Label1.Text = "Nro. Resultados previstos"
                Label2.Text = "Detalhes do orçamento por ato."

                Label21.Text = "Budget AICS By Expted Result"
                Label3.Text = "Orçamento total"
                Label4.Text = "Diferença"
            Case "FR"
                Label1.Text = "N° Résultats attendus"
                Label2.Text = "Détails du budget par acte."

                Label21.Text = "Budget AICS By Expted Result"
                Label3.Text = "Budget total"
                Label4.Text = "Différence"
            Case Else
                Label1.Text = "Nr. Risultati Attesi"
                Label2.Text = "Budget Dettagli per att."

                Label21.Text = "Budget AICS - Risultati Attesi"
                Label3.Text = "Budget Totale"
                Label4.Text = "Differenza"

        End Select
    End Sub

    ''' <summary>
    ''' Restores the default cursor and calls Back_Form; On Error Resume Next lets the close go on
    ''' if either step fails.
    ''' </summary>
    Private Sub Gestione_budgetAICS_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Cursor.Current = Cursors.Default
        Back_Form()
    End Sub
    ''' <summary>
    ''' Prepares the form in a fixed order: captions first, then the count of expected results, then
    ''' the accounts, then the grid through Ridimensiona.
    ''' </summary>
    Private Sub Gestione_budgetAICS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim I1 As Integer
        Call TraduciForm()

        On Error Resume Next

        ' This update has no project filter, so it replaces a NULL idConto1 with 0 in every row of
        ' Progetti, giving later reads of the count a number instead of NULL.
        sql = "UPDATE Progetti set IdConto1 = 0 where idconto1 is NULL "
        cn.Execute(sql)
        ' creare differenti conti AICS per ogni risultato atteso
        I1 = F_NrRes(Id_Progetto)

        NrRes.Text = I1

        ' CaricaNuoviContiAICS runs with the count already stored; a value typed at the prompt
        ' below is saved after this call, and Ridimensiona reads the count again through F_NrRes.
        Call CaricaNuoviContiAICS(Id_Progetto)
        If IsNt(I1) Then
CHIEDI:
            ' The prompt offers the current count as default; CDbl then CInt turns text such as
            ' "3" into 3, and text that cannot be converted raises an error that Resume Next
            ' skips, leaving I1 unchanged.
            I1 = CInt(CDbl(InputBox("Nr. Risultati Attesi ", "Colonne da elaborare", I1, 600, 600)))
            If IsNt(I1) Then GoTo CHIEDI
            If Not IsNumeric(I1) Then GoTo CHIEDI
            NrRes.Text = I1
            'occorre mett Valore in progetto

            sql = "SELECT idConto1 from progetti where id=" & Id_Progetto
            ' The count of expected results is kept in idConto1 of the project's Progetti row;
            ' ADODB cursor type 1 and lock type 2 (keyset, pessimistic) let the field be set and
            ' written back with Update.
            With rrcd1
                .Open(sql, cn, 1, 2)
                If Not .EOF Then
                    .Fields("idConto1").Value = I1
                End If
                .Update()
                .Close()
            End With

        End If
        ' Ridimensiona re-reads the count so the grid gets one Res column per expected result.
        Call Ridimensiona()


        On Error Resume Next

    End Sub

    Private Sub Gestione_budgetAICS_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize

        ' The grid takes the form width less 30 pixels, and its bottom edge sits 50 pixels above
        ' the form's bottom.
        DataGrid1.Width = (Me.Width - 30)
        DataGrid1.Height = Me.Height - 50 - DataGrid1.Top

        Label21.Width = Me.Width

        ' Height 0 is ignored because BoundsSpecified omits Height, so only the title's position
        ' and width change, pinning it across the top.
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

    End Sub
    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs)

        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the database for the current number of expected results, decides
    ''' which columns can be edited and how they look, then refreshes the totals; every edit saved
    ''' by CellEndEdit and every count change made in NrRes ends here.
    ''' </summary>
    Private Sub Ridimensiona()
        ' With Resume Next, any failing step, including one inside CalcolaTotali, is skipped and
        ' the rest still runs, so a failing query leaves the grid without data and shows no
        ' message.
        On Error Resume Next


        Dim I1 As Integer
        I1 = F_NrRes(Id_Progetto)

        ' Column order fixes the grid indexes used below: 0 ID, 1 IDConto, 2 Contoreport, 3
        ' NomeConto, 4 CDiretto, 5 Quant, 6 Price, 7 Budget, then Res1 to ResN, then OtherRes,
        ' Diff, Partner and NrAtt last. With N = 3 there are 15 columns, OtherRes is index 11
        ' (Count - 4) and Diff index 12 (Count - 3).
        sql = "SELECT    "
        sql = sql & vbCrLf & "  ContiRes.ID "
        sql = sql & vbCrLf & ", ContiRes.IDConto "
        sql = sql & vbCrLf & ", CONTI.Contoreport"
        sql = sql & vbCrLf & ", CONTI.NomeConto"
        sql = sql & vbCrLf & ", CDiretto "
        sql = sql & vbCrLf & ", Conti.Quant "
        sql = sql & vbCrLf & ", Conti.Price"
        sql = sql & vbCrLf & ", CONTI.FirstBudget+ CONTI.Revisions as Budget"

        For I = 1 To I1
            sql = sql & vbCrLf & ", Res" & I
        Next


        sql = sql & vbCrLf & ", OtherRes"
        ' Diff is the budget less every listed Res column and OtherRes; with N = 2 it reads
        ' FirstBudget+Revisions-Res1-Res2-OtherRes, and under SQL rules a NULL in any of these
        ' makes Diff NULL for that row.
        sql = sql & vbCrLf & ", CONTI.FirstBudget+ CONTI.Revisions"

        For I = 1 To I1
            sql = sql & vbCrLf & "-Res" & I
        Next

        sql = sql & vbCrLf & "- OtherRes AS Diff"
        sql = sql & vbCrLf & ", Partner "
        sql = sql & vbCrLf & ", NrAtt"
        sql = sql & vbCrLf & "  FROM      "
        ' Only accounts with a ContiRes row appear, and the project filter is applied to CONTI.
        sql = sql & vbCrLf & "  ContiRes INNER JOIN CONTI ON Conti.idconto= ContiRes.idconto "

        sql = sql & vbCrLf & "  WHERE     (Conti.IdProgetto = " & Id_Progetto & ")  "
        sql = sql & vbCrLf & "  ORDER BY Contoreport"
        Call Apri_Cs

        ' A new table on each reload keeps the grid from holding rows or columns left from an
        ' earlier count of results.
        elenco = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql


        StringaExportDataGrid1 = Command01.CommandText


        elenco.Clear()
        ' DataTable.Load reads the whole result set and builds its columns from it, so the grid's
        ' columns always match the query just built.
        elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()


        DataGrid1.InitializeLifetimeService()

        Dim bs1 As New BindingSource(elenco, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs1
        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is replaced by a
                ' ValmeRio.DataGridViewAutoFilterColumnHeaderCell built from the current one; this
                ' has to run after binding, once the columns exist.
                column.HeaderCell = New ValmeRio.DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.BackColor = Color.LightYellow
            Next
        End If
        'auto resize columns
        DataGrid1.AutoResizeColumns()
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)

        For I = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(I).Visible = True
        Next
        'Nascondi colonne nascoste
        DataGrid1.Columns(0).Visible = 0
        DataGrid1.Columns(1).Visible = 0

        DataGrid1.Columns(2).ReadOnly = True
        DataGrid1.Columns(3).ReadOnly = True
        DataGrid1.Columns(7).ReadOnly = True
        DataGrid1.Columns(DataGrid1.Columns.Count - 4).ReadOnly = True
        ' Runs after the flags above, so from Quant onward every column ends up editable and
        ' green; Diff is locked again below, and a changed Budget is put back by CellEndEdit.
        For I = 5 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(I).ReadOnly = 0
            DataGrid1.Columns(I).DefaultCellStyle.BackColor = Color.LightGreen
        Next
        DataGrid1.Columns(DataGrid1.Columns.Count - 3).ReadOnly = True
        DataGrid1.Columns(7).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(DataGrid1.Columns.Count - 3 ).DefaultCellStyle.BackColor = Color.GreenYellow
        ' Quant and Price get two decimals, thousands separators and right alignment.
        For I = 5 To 6
            DataGrid1.Columns(I).Width = 90
            DataGrid1.Columns(I).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(I).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' The same number format covers Budget, each Res column, OtherRes and Diff; with N = 3
        ' that is indexes 7 to 12.
        For I = 7 To DataGrid1.Columns.Count - 3
            DataGrid1.Columns(I).Width = 90
            DataGrid1.Columns(I).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(I).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        ' Totals are recomputed after each reload so the text boxes follow the grid.
        Call CalcolaTotali()

    End Sub

    ''' <summary>
    ''' Captures row position, account and the cell's current value before editing begins; the value
    ''' saved in SalvaValore is what CellEndEdit puts back.
    ''' </summary>
    Private Sub DataGrid1_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
        Dim NomeColonnaDg4 As String
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_Conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdConto").Value

        NomeColonnaDg4 = DataGrid1.Columns.Item(e.ColumnIndex).Name
        On Error Resume Next

        SalvaValore = DataGrid1.Rows(PosDgv1).Cells(NomeColonnaDg4).Value
    End Sub
    ''' <summary>
    ''' Handles each edited value by column: cleared cells and the Budget, Contoreport and NomeConto
    ''' columns get their earlier value back, Quant and Price are written to CONTI, and any other
    ''' column goes to the same-named column of ContiRes, after which the grid is rebuilt.
    ''' </summary>
    Private Sub DataGrid1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit

        Dim NomeColonnaDg4 As String
        Dim ColonnaDg4 As Integer
        Dim rs9 As ADODB.Recordset

        If DataGrid1 Is Nothing Then Exit Sub

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdConto").Value) Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = DataGrid1.CurrentRow.Index

        NomeColonnaDg4 = DataGrid1.Columns.Item(e.ColumnIndex).Name
        ColonnaDg4 = e.ColumnIndex

        ' A cell cleared to DBNull is not saved; it gets back the value from SalvaValore.
        If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(NomeColonnaDg4).Value) Then

            DataGrid1.Rows(PosDgv1).Cells(ColonnaDg4).Value = SalvaValore
            SalvaValore = ""

        Else

            ' Like with no wildcard characters compares the whole name, so only columns named
            ' budget (after lower-casing), Contoreport or NomeConto take these branches.
            If LCase(NomeColonnaDg4) Like "budget" Then
                ' Budget is computed by the query from FirstBudget and Revisions, so an edit to it
                ' is undone rather than saved.
                DataGrid1.Rows(PosDgv1).Cells(NomeColonnaDg4).Value = SalvaValore

            ElseIf NomeColonnaDg4 Like "Contoreport" Then
                DataGrid1.Rows(PosDgv1).Cells(NomeColonnaDg4).Value = SalvaValore
            ElseIf NomeColonnaDg4 Like "NomeConto" Then
                DataGrid1.Rows(PosDgv1).Cells(NomeColonnaDg4).Value = SalvaValore
            Else

                Dim T As String
                Dim XX As Double

                T = DataGrid1.Rows(PosDgv1).Cells(NomeColonnaDg4).Value


                ' A numeric entry goes through Double and back to text in the current culture, so
                ' for example "007" is stored as "7".
                If IsNumeric(T) Then
                    XX = T
                    T = XX
                End If


                ' Quant and Price belong to CONTI; every other editable column of the grid comes
                ' from ContiRes.
                If NomeColonnaDg4 Like "Quant" Or NomeColonnaDg4 Like "Price" Then
                    ' rs9 is only a second reference to the shared rrcd1 recordset, so it has to
                    ' be closed before rrcd1 is opened again, as CalcolaTotali does during the
                    ' reload below.
                    rs9 = rrcd1
                    ' The grid column name goes straight into the statement; this works because
                    ' the grid columns carry the database column names from the query.
                    sql = "Select  " & NomeColonnaDg4 & " from CONTI "
                    sql = sql & vbCrLf & " where  IdConto=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdConto").Value

                    rs9.Open(sql, cn, 1, 2)
                    rs9.Fields(0).value = T
                    rs9.Update()
                    rs9.Close()
                    rs9 = Nothing
                Else
                    rs9 = rrcd1
                    sql = "Select  " & NomeColonnaDg4 & " from ContiRes "
                    ' The ContiRes row is found by IdConto, not by the ID in hidden column 0; only
                    ' the recordset's current row, the first match, receives the value.
                    sql = sql & vbCrLf & " where  IdConto=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdConto").Value

                    rs9.Open(sql, cn, 1, 2)
                    rs9.Fields(0).value = T
                    rs9.Update()
                    rs9.Close()
                    rs9 = Nothing
                End If
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index
                ' The whole grid is reloaded so that Diff and the totals reflect the saved value.
                Call Ridimensiona()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Records the account and the cell's value on entering a cell, as CellBeginEdit does, so
    ''' SalvaValore tracks the cell last entered.
    ''' </summary>
    Private Sub DataGrid1_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellEnter
        Dim NomeColonnaDg4 As String

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_Conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdConto").Value

        On Error Resume Next

        NomeColonnaDg4 = DataGrid1.Columns.Item(e.ColumnIndex).Name
        SalvaValore = DataGrid1.Rows(PosDgv1).Cells(NomeColonnaDg4).Value
    End Sub

    ''' <summary>
    ''' Handling this event stops the grid from showing its default error dialog when a typed value
    ''' cannot be converted to the column's type, and ThrowException = False keeps the error from
    ''' being raised.
    ''' </summary>
    Private Sub DataGrid1_DataError(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        Dim T As String
        T = e.ToString
        e.ThrowException = False
    End Sub

    Private Sub Command4_Click_1(sender As Object, e As EventArgs) Handles Command4.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Fills BudgetVT with the budget of the project's accounts whose IdMastro is 4, BudgetOT with
    ''' the amounts spread over results for those accounts, and BudgetTT with the first less the
    ''' second.
    ''' </summary>
    Private Sub CalcolaTotali()

        sql = "SELECT    "
        sql = sql & vbCrLf & "  SUM( FirstBudget+ Revisions) as T_Budget"

        sql = sql & vbCrLf & " FROM Conti "
        sql = sql & vbCrLf & " Where IdMastro = 4 "
        sql = sql & vbCrLf & " AND IdProgetto = " & Id_Progetto
        With rrcd1
            .Open(sql, cn, 1, 2)

            If Not .EOF Then
                BudgetVT.Text = FormatNumber(.Fields("T_Budget").Value, 2)
            End If
            .Close()
        End With


        sql = "SELECT    "
        sql = sql & vbCrLf & " SUM("
        ' Always adds Res1 to Res20, whatever count the grid shows, so ContiRes needs all twenty
        ' columns; the trailing plus is completed by OtherRes, giving
        ' SUM(Res1+...+Res20+OtherRes), and a row with a NULL in any of them adds nothing.
        For I = 1 To 20
            sql = sql & vbCrLf & "Res" & I & "+"
        Next
        sql = sql & vbCrLf & "  OtherRes) as T_Budget "
        sql = sql & vbCrLf & " FROM ContiRes inner JOIN Conti C ON ContiRes.idconto=C.idconto"
        sql = sql & vbCrLf & " Where IdMastro = 4 "
        sql = sql & vbCrLf & " AND IdProgetto = " & Id_Progetto
        With rrcd1
            .Open(sql, cn, 1, 2)

            If Not .EOF Then
                BudgetOT.Text = FormatNumber(.Fields("T_Budget").Value, 2)
            End If
            .Close()
        End With
        ' The formatted texts are parsed back with CDbl in the current culture; for example
        ' 1,000.00 and 850.00 give 150.00.
        BudgetTT.Text = FormatNumber(CDbl(BudgetVT.Text) + 0 - (CDbl(BudgetOT.Text) + 0), 2)

    End Sub
    Private Sub Command8_Click(sender As Object, e As EventArgs) Handles Command8.Click
        Call ExpInExcel()
    End Sub

    ''' <summary>
    ''' Exports a budget report to an Excel workbook made from a template, with one row per account
    ''' holding its budget, allocation and spending per expected result, plus heading rows from
    ''' CONTITitoli, subtotals per BudgetItem and two grand totals; unused result columns are
    ''' removed before saving.
    ''' </summary>
    Private Sub ExpInExcel()

        ' The export runs only when V_vellalor is False.
        If V_vellalor Then
        Else
            Dim I7 As Integer
            Dim MIN1 As String
            Dim Nome_excel As String
            Dim Ultima1 As Integer


            Dim StringaSql As String

            If Not V_vellalor Then
                ' Inside this branch V_vellalor is False, so the 2022 template from the temp
                ' folder is the one opened.
                Call GetExcel(NomeFolderTemp & "\" & "NewStdTemplate2022.xlsx")
            Else
                Call GetExcel(NomeFolderTemp & "\" & "NewStdTemplate2018.xlsx")

            End If

            MyXl.Application.Visible = True

            sql = ""
            I7 = F_NrRes(Id_Progetto)
            sql = "SELECT    "
            sql = sql & vbCrLf & " contiTitoli.BudgetItem AS BudgetItem"
            sql = sql & vbCrLf & ", CONTI.Contoreport"
            sql = sql & vbCrLf & ", CONTI.NomeConto"
            sql = sql & vbCrLf & ", CASE WHEN CDiretto = 1 THEN 'S' ELSE '' END as CDiretto "
            sql = sql & vbCrLf & ", Conti.Quant "
            sql = sql & vbCrLf & ", Conti.Price"
            sql = sql & vbCrLf & ", CONTI.FirstBudget+ CONTI.Revisions as Budget"

            ' Always writes twenty interleaved Res/Speso pairs, so in the sheet Budget is column 7
            ' (G), Res1 column 8, Speso1 column 9 and Speso20 column 47; pairs beyond the real
            ' count are deleted near the end.
            For I = 1 To 20
                sql = sql & vbCrLf & ", Res" & I
                ' Speso for result i sums DareRendiconto minus AvereRendiconto over the account's
                ' Partitadoppia lines tagged with that NrRes, leaving out every transaction (same
                ' NumeroTransazione and idsede) that also has a line on the account given by
                ' Id_contoChiusuraE.
                sql = sql & vbCrLf & ", (Select Sum(DareRendiconto-AvereRendiconto)"
                sql = sql & vbCrLf & "          FROM Partitadoppia AS P" & I
                sql = sql & vbCrLf & "          Where NrRes = " & I
                sql = sql & vbCrLf & "          AND (IdConto = ContiRes.idConto)"
                sql = sql & vbCrLf & " and (NOT EXISTS"
                sql = sql & vbCrLf & " (SELECT  IdConto FROM Partitadoppia AS B "
                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " B.NumeroTransazione =  P" & I & ".NumeroTransazione"
                sql = sql & vbCrLf & " and B.idsede = P" & I & ".idsede"

                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & " )))  "
                sql = sql & vbCrLf & "          ) AS Speso" & I
            Next

            ' After the pairs come OtherRes 48, SpesoAltro 49, Diff 50, SpesoTotale 51, Partner 52
            ' and NrAtt 53 (column BA), which is why the range below ends at BA.
            sql = sql & vbCrLf & ", OtherRes"

            sql = sql & vbCrLf & ", (Select Sum(DareRendiconto-AvereRendiconto)"
            sql = sql & vbCrLf & "          FROM Partitadoppia PA"
            ' Covers lines with NrRes below 1. Lines with a NULL NrRes fail this test and are
            ' excluded.
            sql = sql & vbCrLf & "          Where NOT NrRes >= 1"
            sql = sql & vbCrLf & "          AND (IdConto = ContiRes.idConto)"
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = PA.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = PA.idsede"

            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
            sql = sql & vbCrLf & "          ) AS SpesoAltro"
            sql = sql & vbCrLf & ", CONTI.FirstBudget+ CONTI.Revisions"

            For I = 1 To 20
                sql = sql & vbCrLf & "-Res" & I
            Next

            sql = sql & vbCrLf & "- OtherRes AS Diff"

            ' SpesoTotale applies the same exclusion but no NrRes test, so it takes in lines of
            ' every result, including lines with a NULL NrRes.
            sql = sql & vbCrLf & ", (Select Sum(DareRendiconto-AvereRendiconto)"
            sql = sql & vbCrLf & "          FROM Partitadoppia PT"
            sql = sql & vbCrLf & "          Where "
            sql = sql & vbCrLf & "          (IdConto = ContiRes.idConto)"
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = PT.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = PT.idsede"

            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
            sql = sql & vbCrLf & "          ) AS SpesoTotale"


            sql = sql & vbCrLf & ", Partner "
            sql = sql & vbCrLf & ", NrAtt"
            sql = sql & vbCrLf & "  FROM      "
            sql = sql & vbCrLf & "  ContiRes INNER JOIN CONTI ON Conti.idconto= ContiRes.idconto "
            ' The inner join to CONTITitoli leaves out accounts without a matching idTitolo.
            sql = sql & vbCrLf & "  INNER JOIN CONTITitoli ON Conti.idTitolo= CONTITitoli.idTitolo "

            sql = sql & vbCrLf & "  WHERE     (Conti.IdProgetto = " & Id_Progetto & ")  "

            ' Three heading selects follow, each with the detail select's column count and order:
            ' T1/DT1 and T2/DT2 where present, and the BudgetItem with its Titolo; their amounts
            ' are zero so they leave the subtotals unchanged, and UNION without ALL also drops
            ' identical rows.
            sql = sql & vbCrLf & "  UNION SELECT"
            sql = sql & vbCrLf & " contiTitoli.BudgetItem AS BudgetItem"
            sql = sql & vbCrLf & ", contiTitoli.T1 AS ContoReport"
            sql = sql & vbCrLf & ", contiTitoli.DT1 AS NomeConto"
            sql = sql & vbCrLf & ", '' "
            sql = sql & vbCrLf & ", 0 as Quant "
            sql = sql & vbCrLf & ", 0 as Price"
            sql = sql & vbCrLf & ", 0 AS Budget"
            For I = 1 To 20
                sql = sql & vbCrLf & ", 0 as Res" & I
                sql = sql & vbCrLf & ", 0 AS Speso" & I
            Next


            sql = sql & vbCrLf & ", 0 as OtherRes"
            sql = sql & vbCrLf & ", 0 AS SpesoAltro"
            sql = sql & vbCrLf & ", 0 AS Diff"
            sql = sql & vbCrLf & ", 0 AS SpesoTotale"
            sql = sql & vbCrLf & ", '' as Partner "
            sql = sql & vbCrLf & ", 0 NrAtt"
            sql = sql & vbCrLf & "  FROM CONTITitoli  "
            sql = sql & vbCrLf & "  WHERE     (contiTitoli.IdProgetto = " & Id_Progetto & ")  "
            sql = sql & vbCrLf & "  AND NOT  contiTitoli.T1 IS NULL "

            sql = sql & vbCrLf & " UNION SELECT"
            sql = sql & vbCrLf & " contiTitoli.BudgetItem AS BudgetItem"
            sql = sql & vbCrLf & ", contiTitoli.T2 AS ContoReport"
            sql = sql & vbCrLf & ", contiTitoli.DT2 AS NomeConto"
            sql = sql & vbCrLf & ", '' "
            sql = sql & vbCrLf & ", 0 as Quant "
            sql = sql & vbCrLf & ", 0 as Price"
            sql = sql & vbCrLf & ", 0 AS Budget"
            For I = 1 To 20
                sql = sql & vbCrLf & ", 0 as Res" & I
                sql = sql & vbCrLf & ", 0 AS Speso" & I
            Next
            sql = sql & vbCrLf & ", 0 as OtherRes"
            sql = sql & vbCrLf & ", 0 AS SpesoAltro"
            sql = sql & vbCrLf & ", 0 AS Diff"
            sql = sql & vbCrLf & ", 0 AS SpesoTotale"
            sql = sql & vbCrLf & ", '' as Partner "
            sql = sql & vbCrLf & ", 0 NrAtt"
            sql = sql & vbCrLf & "  FROM CONTITitoli  "
            sql = sql & vbCrLf & "  WHERE     (contiTitoli.IdProgetto = " & Id_Progetto & ")  "
            sql = sql & vbCrLf & "  AND NOT  contiTitoli.T2 IS NULL "

            sql = sql & vbCrLf & " UNION SELECT"
            sql = sql & vbCrLf & " contiTitoli.BudgetItem AS BudgetItem"
            sql = sql & vbCrLf & ", contiTitoli.BudgetItem AS ContoReport"
            sql = sql & vbCrLf & ", contiTitoli.Titolo AS NomeConto"
            sql = sql & vbCrLf & ", '' "
            sql = sql & vbCrLf & ", 0 as Quant "
            sql = sql & vbCrLf & ", 0 as Price"
            sql = sql & vbCrLf & ", 0 AS Budget"
            For I = 1 To 20
                sql = sql & vbCrLf & ", 0 as Res" & I
                sql = sql & vbCrLf & ", 0 AS Speso" & I
            Next
            sql = sql & vbCrLf & ", 0 as OtherRes"
            sql = sql & vbCrLf & ", 0 AS SpesoAltro"
            sql = sql & vbCrLf & ", 0 AS Diff"
            sql = sql & vbCrLf & ", 0 AS SpesoTotale"
            sql = sql & vbCrLf & ", '' as Partner "
            sql = sql & vbCrLf & ", 0 NrAtt"
            sql = sql & vbCrLf & "  FROM CONTITitoli  "
            sql = sql & vbCrLf & "  WHERE     (contiTitoli.IdProgetto = " & Id_Progetto & ")  "
            ' Sorting by BudgetItem then Contoreport keeps each BudgetItem's headings and accounts
            ' together, which the subtotal grouping on column 1 depends on.
            sql = sql & vbCrLf & "  ORDER BY BudgetItem, Contoreport"

            Nome_excel = "BudgetAICS"
            Call FocusSheet(Nome_excel)

            With rrcd1
                ' Opened read-only (lock type 1) only to copy the field names into row 1; the data
                ' itself is written from A2 by ExportRsetInXls.
                .Open(sql, cn, 1, 1)

                'Ridina colonne
                For I = 0 To .Fields.Count - 1

                    MyXl.Application.Cells(1, I + 1).Value = .Fields(I).Name
                Next
                .Close()
            End With

            ' From here on errors are skipped, so a failed export, subtotal or save leaves the
            ' workbook as far as it got, with no message.
            On Error Resume Next
            StringaSql = sql
            Call ExportRsetInXls("A2", StringaSql)
            ' The range spans row 1 to N_RigheRset + 2, from column A to BA.
            Stringa = "A1:BA" & N_RigheRset + 2
            MyXl.Application.Visible = True
            MyXl.Application.Cells(1, 1).select


            If Not IsNt(N_RigheRset) Then


                ' GroupBy 1 groups on BudgetItem and adds a sum row below each group with a page
                ' break between groups; Replace False keeps any subtotals already on the sheet.
                MyXl.Application.Range(Stringa).Select()

                ' Columns 7 to 51 are Budget through SpesoTotale; Partner and NrAtt are not
                ' summed.
                Dim colonne() As Integer = {7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36, 37, 38, 39, 40, 41, 42, 43, 44, 45, 46, 47, 48, 49, 50, 51}
                'inserire subtotali per budgetItem
                MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=colonne, Replace:=False, _
                                                    PageBreaks:=True, SummaryBelowData:=True)


            End If

            sql = "SELECT    "
            sql = sql & vbCrLf & "  SUM(CONTI.FirstBudget+ CONTI.Revisions) as Budget"
            sql = sql & vbCrLf & "  FROM      "
            sql = sql & vbCrLf & "  CONTI "

            sql = sql & vbCrLf & "  WHERE     (Conti.IdProgetto = " & Id_Progetto & ")  "
            ' BE1 receives the project's total budget over all its accounts, not only those with a
            ' ContiRes row.
            Call ExportRsetInXls("BE1", sql)

            sql = "SELECT    "
            sql = sql & vbCrLf & "  SUM(CONTI.FirstBudget+ CONTI.Revisions) as Budget"
            sql = sql & vbCrLf & "  FROM      "
            sql = sql & vbCrLf & "  ContiRes INNER JOIN CONTI ON Conti.idconto= ContiRes.idconto "

            sql = sql & vbCrLf & "  WHERE     (Conti.IdProgetto = " & Id_Progetto & ")  "
            sql = sql & vbCrLf & "  AND (CDiretto =1)  "
            ' BF1 receives the budget of accounts flagged CDiretto = 1 that have a ContiRes row.
            Call ExportRsetInXls("BF1", sql)

            ' The last kept column is 7 + 2 × count, so deletion starts at the next one: with 3
            ' results Ultima1 is 14 (Res4), and columns 14 to 47, Res4 through Speso20, are
            ' removed; with 20 results Ultima1 is 48 and nothing is deleted.
            Ultima1 = 7 + I7 * 2 + 1
            If Ultima1 < 47 Then
                MIN1 = Lettera(Ultima1)

                MIN1 = MIN1 & ":"
                MIN1 = MIN1 & Lettera(47)
                xlSheet.Columns(MIN1).Select()
                ' Deleting whole columns shifts everything on their right to the left, including
                ' OtherRes onward and the totals written in BE1 and BF1.
                MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
            End If

            MyXl.Application.Visible = False


            Dim Titolo As String

            Titolo = F_TitoloBreve(Id_Progetto)

            Dim NomeQuale As String

            NomeQuale = "Budget_"

            NomeQuale = NomeQuale & Titolo & "_" & Id_Anno
            ' The file name is Budget_, then the short title from F_TitoloBreve, an underscore and
            ' Id_Anno.
            Call SalvaXls(NomeQuale)

        End If
    End Sub


    ''' <summary>
    ''' Shows the stored count again and selects all of it, so typing replaces the value instead of
    ''' appending to it.
    ''' </summary>
    Private Sub NrRes_Enter(sender As Object, e As EventArgs) Handles NrRes.Enter
        Dim I As Integer
        I = F_NrRes(Id_Progetto)
        NrRes.Text = I
        With NrRes
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub NrRes_KeyPress(sender As Object, e As KeyPressEventArgs) Handles NrRes.KeyPress
        ' Enter (13) and Tab (9) are swallowed and move focus to the grid, which fires NrRes_Leave
        ' and saves the count.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            DataGrid1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Saves a new count of expected results and reloads the grid; non-numeric text and counts
    ''' above 20 return without saving or reloading, matching the twenty Res columns used by the
    ''' totals and the export.
    ''' </summary>
    Private Sub NrRes_Leave(sender As Object, e As EventArgs) Handles NrRes.Leave

        Dim i1 As Integer

        If Not IsNumeric(NrRes.Text) Then Exit Sub
        ' Assigning the text to an Integer rounds any fractional value to a whole number.
        i1 = NrRes.Text
        If i1 > 20 Then Exit Sub
        If Not IsNt(i1) Then

            ' The count is written to Progetti.idConto1 first, and only then is
            ' CaricaNuoviContiAICS called.
            sql = "SELECT idConto1 from progetti where id=" & Id_Progetto
            With rrcd1
                .Open(sql, cn, 1, 2)
                If Not .EOF Then
                    .Fields("idConto1").Value = i1
                End If
                .Update()
                .Close()
            End With
            ' creare differenti conti AICS per ogni risultato atteso
            Call CaricaNuoviContiAICS(Id_Progetto)
        End If


        ' Runs for any number up to 20, including when IsNt held and nothing was saved.
        Call Ridimensiona()
    End Sub
End Class
