' Loads the per-account debit, credit and balance totals for project C_Progetto into DataGrid5,
' covering transaction dates from F_DataEsercizio up to the closing date typed in DataChiusura.
' The SQL groups EstraiContiPatrProgetti rows joined to partitadoppia by account and leaves out
' whole transactions that touch the account from Id_contoChiusuraP. The result is loaded into a
' DataTable and bound through a BindingSource, and then the columns get filter headers, widths and
' number formats.
Imports System.Data.SqlClient
Partial Friend Class ChiusuraProgettiUltima
    Inherits System.Windows.Forms.Form

    Private Sub Ridimensiona()
        ' After a posting the form is reset with no closing date, and the grid is only cleared.
        If IsNt(DataChiusura.Text) Then DataGrid5.DataSource = Nothing : Exit Sub
        On Error GoTo ErroreRidimensiona

        NomeTabella = VerificaEsistenzaBudget.F_TabBudget(C_Progetto)

        sql = "SELECT   "

        sql = sql & vbCrLf & "V.ID"
        sql = sql & vbCrLf & ", V.Description"
        sql = sql & vbCrLf & ", V.ContoReport"
        sql = sql & vbCrLf & ", V.NomeConto"
        sql = sql & vbCrLf & ", V.IDConto"

        sql = sql & vbCrLf & ", SUM(P.EuroDepositi) AS Dare"
        sql = sql & vbCrLf & ", SUM(P.EuroPrelievi) AS Avere"
        ' Saldo is the net of the two sums, e.g. deposits 100 and withdrawals 30 give 70.
        sql = sql & vbCrLf & ", SUM(P.EuroDepositi - P.EuroPrelievi) AS Saldo"

        sql = sql & vbCrLf & "FROM  "
        sql = sql & vbCrLf & " EstraiContiPatrProgetti AS V "
        sql = sql & vbCrLf & "INNER JOIN   partitadoppia AS P ON V.IDConto = P.IDConto"

        ' Between includes both ends, so transactions dated exactly on the closing date are
        ' counted.
        sql = sql & vbCrLf & " WHERE P.DataTransazione Between " & vbCrLf & StringaData(F_DataEsercizio())
        sql = sql & vbCrLf & " AND " & StringaData(CDate(DataChiusura.Text))
        sql = sql & vbCrLf & " AND P.IDProgettoRendiconto = " & C_Progetto

        ' Any transaction with a line on the account from Id_contoChiusuraP is dropped whole,
        ' matched by NumeroTransazione and idsede, so its other lines are not summed either.
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & ")))  "

        sql = sql & vbCrLf & "GROUP BY"
        sql = sql & vbCrLf & " V.ID"
        sql = sql & vbCrLf & ", V.Description"
        sql = sql & vbCrLf & ", V.ContoReport"
        sql = sql & vbCrLf & ", V.NomeConto"
        sql = sql & vbCrLf & ", V.IDConto"
        sql = sql & vbCrLf & "ORDER BY V.Description"


        Apri_Cs()
        Dim dataTable5 As New DataTable

        '*************************************************************
        '********************* QUERY GRID 5***************************
        '*************************************************************

        Command05 = cs.CreateCommand
        Command05.CommandText = sql

        SalvaInTxtComando(sql)

        StringaExportDataGrid5 = (Command05.CommandText)

        dataTable5.Clear()
        dataTable5.Load(Command05.ExecuteReader)

        Command05.Dispose()

        DataGrid5.InitializeLifetimeService()

        Dim bindingSource5 As New BindingSource(dataTable5, Nothing)
        DataGrid5.ReadOnly = False
        DataGrid5.DataSource = bindingSource5
        If DataGrid5.DataSource IsNot Nothing Then
            For Each column5 As DataGridViewColumn In DataGrid5.Columns
                ' Each header is wrapped in an auto-filter header cell built from the existing
                ' one.
                column5.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column5.HeaderCell)
                column5.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, System.Drawing.GraphicsUnit.Pixel)
            Next
        End If

        DataGrid5.AutoResizeColumns()
        DataGrid5.AutoResizeRows()

        ' The DataTable already holds the rows, so the grid keeps its data after the connection is
        ' closed.
        Cs_close(cs, Command05)

        DataGrid5.ReadOnly = True

        ' From here errors are ignored, so column settings that do not apply are skipped without a
        ' message.
        On Error Resume Next


        ' Index order follows the SELECT list: 0 ID, 1 Description, 2 ContoReport, 3 NomeConto, 4
        ' IDConto, 5 Dare, 6 Avere, 7 Saldo.
        For i = 0 To DataGrid5.Columns.Count - 1
            DataGrid5.Columns(i).ReadOnly = True
        Next

        ' Hides the ID and IDConto key columns.
        DataGrid5.Columns(0).Visible = False
        DataGrid5.Columns(4).Visible = False

        DataGrid5.Columns(1).Width = 250
        DataGrid5.Columns(2).Width = 80
        DataGrid5.Columns(3).Width = 250
        DataGrid5.Columns(4).Width = 250

        ' Columns 5 onward are the three sums, shown right-aligned with two decimals.
        For i = 5 To DataGrid5.Columns.Count - 1

            DataGrid5.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid5.Columns(i).Width = 90
            DataGrid5.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        DataGrid5.Columns(5).HeaderText = "Debit "
        DataGrid5.Columns(6).HeaderText = "Credit "
        DataGrid5.Columns(7).HeaderText = "Balance "

        For i = 5 To DataGrid5.Columns.Count - 1
            DataGrid5.Columns(i).Visible = True
        Next


        DataGrid5.Visible = True
        Exit Sub

ErroreRidimensiona:
        ' Only errors raised before the Resume Next switch end up here.
        MsgBox(Err.Description, MsgBoxStyle.Critical)

    End Sub

End Class
