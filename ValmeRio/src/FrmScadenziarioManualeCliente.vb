' Lets the user spread one customer receipt, identified by Id_Transizione, over the customer's
' instalment rows in the clientiincassi table, one amount at a time. Load first deletes rows this
' transaction created without a debt. It then calls Visualizza_movimento, which reads the receipt
' from partitadoppia, computes the registered and residual amounts through Calcola_totali and
' fills DataGrid2. Double-clicking a grid row runs Visualizza, which stores the row id in
' C_Pagamento and the debt id in C_Debito and proposes an amount. Enter or Tab in
' ImportoRataPagato then calls Salvataggio, which writes or splits the row, renumbers the debt's
' instalments, clears the inputs with Azzera and reloads the grid. The form closes itself once the
' registered total text equals the receipt total text.
Imports ADODB
Imports System.Math
Imports System.Data.SqlClient
Friend Class FrmScadenziarioManualeCliente
    Inherits System.Windows.Forms.Form
#Disable Warning BC42105 ' Function non tutti i percorsi restituiscono un valore
    Dim C_Saldo As Decimal
    Dim AccontoPrecedente As Decimal
    ''' <summary>
    ''' Reused for every grid query: each load replaces it with a new command created from cs and
    ''' disposes it once the reader has been loaded into Scadenze.
    ''' </summary>
    Dim Command02 As SqlCommand = New SqlCommand

    ''' <summary>
    ''' Index of the current grid row, and below it the first displayed row, both captured before a
    ''' reload so that Ridimensiona can scroll back and reselect the same place.
    ''' </summary>
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    ''' <summary>
    ''' Holds the text of the last query that filled DataGrid2.
    ''' </summary>
    Dim StringaExportDataGrid2 As String

    ''' <summary>
    ''' idDebito of the selected instalment. Salvataggio uses it to recount NrRate for every row of
    ''' that debt, and Azzera sets it back to 0.
    ''' </summary>
    Dim C_Debito As Double
    Dim NumeroRigaTemp As Double
    Dim i As Integer
    Dim Importo_Adesso As Double
    Dim Rata_Pagato As Double
    Dim Totale_Pagamento As Double
    Dim Totale_Registrato As Double
    Dim Rata_Precedente As Double
    Dim Importo_Residuo As Double
    Dim ImportoConVirgola As String
    ''' <summary>
    ''' Id of the clientiincassi row being paid, set by Visualizza. Salvataggio tests it with
    ''' IsNothing.isNT to choose between inserting a new row and updating the row with that id, and
    ''' Azzera resets it to 0 after each save.
    ''' </summary>
    Dim C_Pagamento As Double
    Dim N_riga As Double
    Dim sql3 As String
    ''' <summary>
    ''' Load sets both table names to clientiincassi, so the LEFT JOIN in the grid queries joins
    ''' that table to itself on IdDebito to fetch Descrizione.
    ''' </summary>
    Dim NomeTabella As String
    Dim NomeTabellaTotali As String


    ''' <summary>
    ''' Sums ImportoPagato over the rows tied to the current transaction and shows the sum as
    ''' TotaleRegistrato. ResiduoPagato is the receipt total in TotalePagamento minus that sum.
    ''' Example: a total of 500 with rows paid 200 and 120 gives registered 320 and residual 180.
    ''' When no row matches, the residual is the whole total.
    ''' </summary>
    Private Sub Calcola_totali()

        ' From here on, a failing query or a non-numeric text box skips the failing step, so a
        ' label keeps the value it was given just before.
        On Error Resume Next
        Totale_Pagamento = 0
        ResiduoPagato.Text = FormatNumber(Totale_Pagamento, 2)

        If IsNothing.isNT(Id_Transizione) = False Then

            sql3 = "SELECT SUM(ImportoPagato) as Totale_Registrato, SUM(ImportoPagamento) as Pagamento"
            sql3 = sql3 & " From " & NomeTabella
            sql3 = sql3 & " Where idtransazione = " & Id_Transizione
            ' Grouping by the one idtransazione yields at most one row, so an empty recordset
            ' means nothing has been registered for this receipt yet.
            sql3 = sql3 & " group by idtransazione"

            rrcd23.Open(sql3, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            TotaleRegistrato.Text = FormatNumber(0, 2)
            Totale_Pagamento = 0
            ResiduoPagato.Text = FormatNumber(Totale_Pagamento, 2)
            If IsNothing.isNT(TotalePagamento.Text) = False Then
                Totale_Pagamento = CDbl(TotalePagamento.Text) + CDbl(0)
            End If
            ' The previous amount is taken only when both the text box and C_Pagamento pass the
            ' IsNothing.isNT check; otherwise Rata_Precedente is 0.
            If IsNothing.isNT(ImportoPagatoPrecedente.Text) = False And IsNothing.isNT(C_Pagamento) = False Then

                Rata_Precedente = CDbl(ImportoPagatoPrecedente.Text) + CDbl(0)
            Else
                Rata_Precedente = 0
            End If

            If IsNothing.isNT(ImportoRataPagato.Text) = False Then
                Importo_Adesso = CDbl(ImportoRataPagato.Text) + CDbl(0)
            Else
                Importo_Adesso = 0

            End If

            If rrcd23.EOF = False And rrcd23.BOF = False Then


                ResiduoPagato.Text = FormatNumber(Totale_Pagamento - rrcd23.Fields("Totale_Registrato").Value, 2)

                If IsNothing.isNT(rrcd23.Fields("Totale_Registrato").Value) = False Then
                    TotaleRegistrato.Text = FormatNumber((rrcd23.Fields("Totale_Registrato").Value), 2)
                End If
                Rata_Pagato = Importo_Adesso + CDbl(0)
                ResiduoPagato.Text = FormatNumber(Totale_Pagamento - rrcd23.Fields("Totale_Registrato").Value, 2)
            Else
                ResiduoPagato.Text = FormatNumber(Totale_Pagamento, 2)
            End If
            rrcd23.Close()

            ' RataNr and NrRate default to 1, so Salvataggio has values to write into a new row.
            If IsNothing.isNT(RataNr.Text) = False Then
            Else
                RataNr.Text = "1"
            End If

            If IsNothing.isNT(NrRate.Text) = False Then
            Else
                NrRate.Text = "1"
            End If

            ' Focus with the whole text selected lets the user overwrite the proposed amount just
            ' by typing.
            ImportoRataPagato.Focus()
            ImportoRataPagato.SelectionStart = 0
            ImportoRataPagato.SelectionLength = Len(ImportoRataPagato.Text)

        End If
    End Sub
    ''' <summary>
    ''' Writes the amount typed in ImportoRataPagato against the current transaction in one of
    ''' several ways, chosen from C_Pagamento and the selected row. It then recounts the instalments
    ''' of the affected debt and refreshes the form.
    ''' </summary>
    Private Sub Salvataggio()

        ' An empty amount stops here, before any table is touched.
        If IsNothing.isNT(ImportoRataPagato.Text) = True Then
            MsgBox(S_NonCompleto)
            ImportoRataPagato.Focus()
            Exit Sub
        End If
        On Error Resume Next
        On Error Resume Next
        ' With no row selected, a new row with ImportoPagamento 0 and idDebito 0 records a payment
        ' that is not tied to any instalment. Load and Command1 delete exactly such rows (idDebito
        ' 0 or null) for this transaction.
        If IsNothing.isNT(C_Pagamento) = True Then

            sql = " select * from " & NomeTabella
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
            On Error Resume Next
            rrcd1.Fields("idFornitore").Value = Id_Cliente
            rrcd1.Fields("NrRate").Value = NrRate.Text
            rrcd1.Fields("iddata").Value = DataPagato.Text

            ' In this branch the row's DataPagato takes the issue date and iddata takes the
            ' payment date. DataPagamento takes the due date, or the payment date when no due date
            ' is given.
            rrcd1.Fields("DataPagato").Value = DataEmissione.Text
            If IsNothing.isNT(DataScadenza.Text) = False Then
                rrcd1.Fields("DataPagamento").Value = DataScadenza.Text
            Else
                rrcd1.Fields("DataPagamento").Value = DataPagato.Text
            End If
            rrcd1.Fields("IDPagamento").Value = C_Pagamento
            rrcd1.Fields("idDebito").Value = 0
            rrcd1.Fields("RataNr").Value = RataNr.Text
            rrcd1.Fields("Note").Value = Descrizione.Text
            ' An empty description is replaced with "Saldo fattura".
            If IsNothing.isNT(rrcd1.Fields("Note").Value) = False Then

            Else
                rrcd1.Fields("Note").Value = "Saldo fattura"
            End If

            rrcd1.Fields("ImportoPagamento").Value = 0
            rrcd1.Fields("ImportoPagato").Value = FormatNumber(ImportoRataPagato.Text, 2, TriState.False)
            rrcd1.Fields("idtransazione").Value = Id_Transizione
            rrcd1.Update()
        Else
            ' Opens only the selected row, by its id.
            sql = " select * from " & NomeTabella & " where " & " id = " & C_Pagamento

            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            ' Exact match: the typed amount equals the instalment and the row is not yet tied to
            ' this transaction, so the row is simply marked as paid by it.
            If rrcd1.Fields("ImportoPagamento").Value = CDbl(ImportoRataPagato.Text) + CDbl(0) And Not rrcd1.Fields("idtransazione").Value = Id_Transizione Then

                rrcd1.Fields("ImportoPagato").Value = ImportoRataPagato.Text
                rrcd1.Fields("idtransazione").Value = Id_Transizione
                rrcd1.Fields("DataPagato").Value = DataPagato.Text
                rrcd1.Update()
            Else
                ' A row that already belongs to this transaction, and whose instalment amount
                ' IsNothing.isNT reports as missing, has its paid amount overwritten.
                If IsNothing.isNT(rrcd1.Fields("ImportoPagamento").Value) = True And rrcd1.Fields("idtransazione").Value = Id_Transizione Then
                    rrcd1.Fields("ImportoPagato").Value = ImportoRataPagato.Text
                    rrcd1.Fields("idtransazione").Value = Id_Transizione
                    rrcd1.Fields("DataPagato").Value = DataPagato.Text
                    rrcd1.Update()


                Else
                    ' Any other case splits the instalment. The selected row becomes fully paid
                    ' for the typed amount and a new row carries the rest. Example: an instalment
                    ' of 300 with 120 typed leaves the old row at 120/120 and adds an open row
                    ' with ImportoPagamento 180, ImportoPagato 0 and idtransazione 0, with the
                    ' same idDebito and NumeroFattura.
                    rrcd1.Fields("DataPagato").Value = DataPagato.Text
                    rrcd1.Fields("ImportoPagato").Value = ImportoRataPagato.Text
                    Importo_Residuo = 0
                    ' The residual must be taken before the next line overwrites ImportoPagamento;
                    ' after that overwrite both fields are equal and the difference would be 0. A
                    ' typed amount above the instalment gives a negative residual.
                    Importo_Residuo = rrcd1.Fields("ImportoPagamento").Value - rrcd1.Fields("ImportoPagato").Value
                    rrcd1.Fields("ImportoPagamento").Value = rrcd1.Fields("ImportoPagato").Value
                    rrcd1.Fields("idtransazione").Value = Id_Transizione
                    rrcd1.Update()
                    ' The debt id and invoice number are read from the updated row so that the
                    ' remainder row inherits them.
                    C_Debito = rrcd1.Fields("idDebito").Value
                    Dim NumeroFattura As String = rrcd1.Fields("NumeroFattura").Value
                    ' IsNothing.isNT on the residual decides whether the remainder row is added.
                    If IsNothing.isNT(Importo_Residuo) = False Then
                        rrcd1.AddNew()
                        rrcd1.Fields("idFornitore").Value = Id_Cliente
                        rrcd1.Fields("NrRate").Value = NrRate.Text
                        rrcd1.Fields("iddata").Value = DataPagato.Text
                        If IsNothing.isNT(DataScadenza.Text) = False Then
                            rrcd1.Fields("DataPagamento").Value = DataScadenza.Text
                        Else
                            ' Unlike the insert branch, the fallback date here is the issue date.
                            rrcd1.Fields("DataPagamento").Value = DataEmissione.Text
                        End If
                        rrcd1.Fields("IDPagamento").Value = C_Pagamento
                        rrcd1.Fields("RataNr").Value = RataNr.Text
                        rrcd1.Fields("Note").Value = Descrizione.Text
                        If IsNothing.isNT(rrcd1.Fields("Note").Value) = False Then

                        Else
                            rrcd1.Fields("Note").Value = "Saldo fattura"
                        End If

                        ' Rounded to two decimals so that noise from the Double subtraction is not
                        ' stored, for example 300 - 120.1 giving 179.9.
                        rrcd1.Fields("ImportoPagamento").Value = Math.Round(Importo_Residuo, 2)
                        rrcd1.Fields("ImportoPagato").Value = 0
                        rrcd1.Fields("idDebito").Value = C_Debito
                        ' idtransazione 0 leaves the remainder open, and the grid query's
                        ' idtransazione = 0 clause keeps it listed.
                        rrcd1.Fields("idtransazione").Value = 0
                        rrcd1.Fields("NumeroFattura").Value = NumeroFattura
                        rrcd1.Update()
                    End If
                End If

            End If

        End If

        ' Any error raised by the writes above, which Resume Next let pass, is shown here. The
        ' pending edit is cancelled, and the recount and refresh are skipped.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            rrcd1.CancelUpdate()
            rrcd1.Close()
            Exit Sub
        End If
        rrcd1.Close()

        On Error Resume Next
        ' Counts the rows that share idDebito and writes that count into nrrate on each of them,
        ' so a split raises the instalment count. Example: a debt with one row, split once, has 2
        ' rows, and both get NrRate 2.
        If IsNothing.isNT(C_Debito) = False Then
            sql = " select"
            sql = sql & vbCrLf & " count(IdDebito) as NumeroRate"
            sql = sql & vbCrLf & " from " & NomeTabella

            sql = sql & vbCrLf & " GROUP BY IdDebito"
            sql = sql & vbCrLf & " Having (((idDebito) =  " & C_Debito & "))"
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            rrcd0.MoveFirst()
            NrRate.Text = rrcd0.Fields("NumeroRate").Value
            sql = "Update " & NomeTabella & " set nrrate = " & Format(NrRate.Text) & " where idDebito = " & C_Debito
            EseguiSqlComm(sql)
            rrcd0.Close()

        End If
        ' Azzera clears the selection state before Visualizza_movimento reloads, so the next save
        ' sees C_Pagamento 0 unless a row is double-clicked again.
        Azzera()
        Visualizza_movimento()


    End Sub
    ''' <summary>
    ''' Resets the inputs: both dates take the payment date, the instalment becomes 1 of 1, the
    ''' amounts become 0, and the selected row and debt ids are cleared.
    ''' </summary>
    Private Sub Azzera()
        On Error Resume Next
        C_Pagamento = 0

        DataEmissione.Text = DataPagato.Text
        DataScadenza.Text = DataPagato.Text
        RataNr.Text = "1"
        NrRate.Text = "1"
        ImportoRata.Text = FormatNumber(0, 2)
        ImportoRataPagato.Text = FormatNumber(0, 2)
        ImportoPagatoPrecedente.Text = FormatNumber(0, 2)
        AccontoPrecedente = 0
        C_Pagamento = 0
        C_Debito = 0
    End Sub

    ''' <summary>
    ''' After confirmation, undoes the payments of this transaction. Rows it created without a debt
    ''' are deleted, and rows it paid are reopened with ImportoPagato 0, idTransazione 0 and no
    ''' payment date. Remainder rows split off earlier are left as they are, and the reopened row
    ''' keeps its reduced ImportoPagamento.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error Resume Next
        ' The five language strings are assigned right before S_Ask is shown.
        ITA = "Azzero i pagamenti caricati adesso?"
        ENG = "Reset payments ?"
        ESP = "Reset pagos ?"
        POR = "Reset pagamentos ?"
        FRA = "Reset paiements ?"
        If MsgBox(S_Ask, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = vbYes Then
            sql = "delete from  " & NomeTabella
            sql = sql & vbCrLf & " where (idTransazione = " & Id_Transizione
            sql = sql & vbCrLf & " and  IdDebito = 0)"
            sql = sql & vbCrLf & " or (idTransazione = " & Id_Transizione
            sql = sql & vbCrLf & " and  IdDebito is null)"
            EseguiSqlComm(sql)
            sql = "update " & NomeTabella & " set ImportoPagato = 0,"
            sql = sql & vbCrLf & " idTransazione = 0,  datapagato = null"
            sql = sql & vbCrLf & " where idTransazione = " & Id_Transizione
            EseguiSqlComm(sql)
            rrcd8.MoveFirst()
            On Error Resume Next
            On Error Resume Next
            Ridimensiona()
            Totale_Pagamento = 0
            Totale_Registrato = 0
            Rata_Pagato = 0
            Rata_Precedente = 0
            Importo_Adesso = 0
            Importo_Residuo = 0
            Visualizza_movimento()

            ' Same grid query as in Visualizza_movimento, run again so the grid shows the reset
            ' rows.
            sql = "SELECT    "
            sql = sql & NomeTabella & ".ID,   "
            sql = sql & NomeTabella & ".IdDebito,  "
            sql = sql & NomeTabella & ".IdFornitore,  "
            sql = sql & vbCrLf & " contatti.NomeSocietà,"
            sql = sql & NomeTabella & ".NRrate,  "
            sql = sql & NomeTabella & ".RataNr,  "
            sql = sql & NomeTabella & ".IdData,  "
            sql = sql & NomeTabella & ".DataPagamento AS Scadenza,"
            sql = sql & NomeTabella & ".DataPagato AS Pagato,"
            sql = sql & NomeTabella & ".ImportoPagamento ,  "
            sql = sql & NomeTabella & ".ImportoPagato, "
            sql = sql & vbCrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) As Saldo, "

            sql = sql & NomeTabella & ".IdPagamento,"
            sql = sql & NomeTabella & ".idtransazione, "
            sql = sql & vbCrLf & " " & NomeTabellaTotali & ".Descrizione,"
            sql = sql & NomeTabella & ".note"

            sql = sql & vbCrLf & " FROM  " & NomeTabella
            sql = sql & vbCrLf & " left JOIN " & NomeTabellaTotali & " ON " & NomeTabella & ".iddebito = " & NomeTabellaTotali & ".IdDebito "
            sql = sql & vbCrLf & " INNER JOIN contatti ON " & NomeTabella & ".IdFornitore = contatti.IdContatto "

            sql = sql & vbCrLf & " where "
            sql = sql & NomeTabella & ".idFornitore = " & Id_Cliente
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " Not " & NomeTabella & ".ImportoPagamento Is Null"
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) <>0 "
            sql = sql & vbCrLf & " or "
            sql = sql & NomeTabella & ".idFornitore = " & Id_Cliente
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "  (" & NomeTabella & ".idtransazione =0"
            sql = sql & vbCrLf & "  or " & NomeTabella & ".idtransazione =" & Id_Transizione & ")"

            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & NomeTabella & ".DataPagamento,"
            sql = sql & NomeTabella & ".DataPagato,"
            sql = sql & NomeTabella & ".IdData,  "
            sql = sql & NomeTabella & ".RataNr  "

            Apri_Cs()
            Scadenze = New DataTable
            Command02 = CType(cs.CreateCommand, SqlCommand)
            Command02.CommandText = sql
            StringaExportDataGrid2 = Command02.CommandText
            Scadenze.Clear()
            Scadenze.Load(Command02.ExecuteReader())
            Command02.Dispose()
            DataGrid2.InitializeLifetimeService()
            Dim BS1 As New BindingSource(Scadenze, Nothing)
            DataGrid2.ReadOnly = False
            DataGrid2.DataSource = BS1
            If DataGrid2.DataSource IsNot Nothing Then
                For Each c As DataGridViewColumn In DataGrid2.Columns
                    c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                    c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif",
                                         10.2F, GraphicsUnit.Pixel)
                Next


            End If
            DataGrid2.RowTemplate.Height = 19
            Cs_close(cs, Command02)
            DataGrid2.ReadOnly = True
            On Error Resume Next
            On Error Resume Next
            If IsNothing.isNT(DataGrid2.Rows.Count) = True Then
                On Error Resume Next
                PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
                PosDgv2 = 0
                PosDgv2 = DataGrid2.CurrentRow.Index

                sql = "SELECT    "
                sql = sql & NomeTabella & ".ID,   "
                sql = sql & NomeTabella & ".IdDebito,  "
                sql = sql & NomeTabella & ".IdFornitore,  "
                sql = sql & vbCrLf & " contatti.NomeSocietà,"
                sql = sql & NomeTabella & ".NRrate,  "
                sql = sql & NomeTabella & ".RataNr,  "
                sql = sql & NomeTabella & ".IdData,  "
                sql = sql & NomeTabella & ".DataPagamento AS Scadenza,"
                sql = sql & NomeTabella & ".DataPagato AS Pagato,"
                sql = sql & NomeTabella & ".ImportoPagamento ,  "
                sql = sql & NomeTabella & ".ImportoPagato, "
                sql = sql & vbCrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) As Saldo, "

                sql = sql & NomeTabella & ".IdPagamento,"
                sql = sql & NomeTabella & ".idtransazione, "
                sql = sql & vbCrLf & " " & NomeTabellaTotali & ".Descrizione,"
                sql = sql & NomeTabella & ".note"

                sql = sql & vbCrLf & " FROM  " & NomeTabella
                sql = sql & vbCrLf & " left JOIN " & NomeTabellaTotali & " ON " & NomeTabella & ".iddebito = " & NomeTabellaTotali & ".IdDebito "
                sql = sql & vbCrLf & " INNER JOIN contatti ON " & NomeTabella & ".IdFornitore = contatti.IdContatto "

                sql = sql & vbCrLf & " where "
                sql = sql & NomeTabella & ".idFornitore = " & Id_Cliente
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " Not " & NomeTabella & ".ImportoPagamento Is Null"
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) <>0 "
                sql = sql & vbCrLf & " or "
                sql = sql & NomeTabella & ".idFornitore = " & Id_Cliente
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & "  (" & NomeTabella & ".idtransazione =0"
                sql = sql & vbCrLf & "  or " & NomeTabella & ".idtransazione =" & Id_Transizione & ")"

                sql = sql & vbCrLf & " ORDER BY "
                sql = sql & NomeTabella & ".IdData,  "
                sql = sql & NomeTabella & ".DataPagamento ,"
                sql = sql & NomeTabella & ".DataPagato,"
                sql = sql & NomeTabella & ".RataNr  "

                Apri_Cs()
                Scadenze = New DataTable
                Command02 = CType(cs.CreateCommand, SqlCommand)
                Command02.CommandText = sql
                StringaExportDataGrid2 = Command02.CommandText
                Scadenze.Clear()
                Scadenze.Load(Command02.ExecuteReader())
                Command02.Dispose()
                DataGrid2.InitializeLifetimeService()
                DataGrid2.ReadOnly = False
                DataGrid2.DataSource = BS1
                If DataGrid2.DataSource IsNot Nothing Then
                    For Each c As DataGridViewColumn In DataGrid2.Columns
                        c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                        c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif",
                                             10.2F, GraphicsUnit.Pixel)
                    Next

                End If
                DataGrid2.RowTemplate.Height = 19
                Cs_close(cs, Command02)
                DataGrid2.ReadOnly = True
                On Error Resume Next
                On Error Resume Next
            End If
        End If

        ' Headers, widths and the saved position are reapplied after the reload.
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Needs a customer, a total, a payment date and a transaction, and exits silently if any is
    ''' missing. For each partitadoppia row matching the transaction, it sets the shared globals and
    ''' calls Registra_Pagamento(True). It then closes the form without any manual allocation.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        'Scadenziario por débito General
        If IsNothing.isNT(Id_Cliente) = True Then Exit Sub
        If IsNothing.isNT(TotalePagamento.Text) = True Then Exit Sub
        If IsNothing.isNT(DataPagato.Text) = True Then Exit Sub
        If IsNothing.isNT(Id_Transizione) = True Then Exit Sub
        ScadenziarioYN = False

        sql = "SELECT  * from partitadoppia"
        sql = sql & vbCrLf & " where idtransizione = " & Id_Transizione
        rcTemp.Open(sql, cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
        If Not rcTemp.EOF Then
            Do Until rcTemp.EOF
                ' The values are set again on each pass, from the form's total, and are the same
                ' for every matching row.
                ImportoDebito = TotalePagamento.Text
                NomeTabellaRate = "ClientiIncassi"
                TabRate = "ClientiRateIncassi"
                Registra_Pagamento(True)
                rcTemp.MoveNext()
            Loop

        End If
        rcTemp.Close()
        Me.Close()
    End Sub
    Private Sub DataGrid1_Click()

        Visualizza_movimento()

    End Sub

    ''' <summary>
    ''' Picks the double-clicked row: saves the scroll and selection positions, loads the row into
    ''' the inputs with Visualizza and recomputes the totals.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick
        If IsNothing.isNT(DataGrid2.Rows.Count) = True Then
            Exit Sub
        End If
        On Error Resume Next
        ' The positions are saved so that Ridimensiona can restore them after the next reload.
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
        Visualizza()
        Calcola_totali()
    End Sub

    Private Sub Refresh_Datagrid()


    End Sub
    ''' <summary>
    ''' Loads the receipt from partitadoppia into the header fields, recomputes the totals, then
    ''' fills DataGrid2 with the customer's instalments.
    ''' </summary>
    Private Sub Visualizza_movimento()

        Dim rrcd27 As Recordset
        N_riga = 0

        On Error Resume Next
        ' The customer name comes from RagioneSociale first; when the transaction row is found,
        ' the CaricaValore lookup on contatti replaces it.
        DataCombo1.Text = RagioneSociale(Id_Cliente)
        Totale_Pagamento = FormatNumber(TotalePagamento.Text, 2)
        rrcd27 = New ADODB.Recordset()
        rrcd27.Open("select * from partitadoppia where idtransazione= " & Id_Transizione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd27.EOF = False Then
            DataEmissione.Text = rrcd27.Fields("dataTransazione").Value
            ' The receipt total is deposits minus withdrawals. For example, eurodepositi 1000 and
            ' europrelievi 0 show 1000 with two decimals.
            TotalePagamento.Text = FormatNumber((rrcd27.Fields("eurodepositi").Value) - (rrcd27.Fields("europrelievi").Value), 2)
            Descrizione.Text = rrcd27.Fields("Description").Value
            DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Cliente)

        End If
        rrcd27.Close()
        rrcd27 = Nothing
        ' Calcola_totali must run after TotalePagamento is filled, because it computes the
        ' residual from that text.
        Calcola_totali()

        sql = "SELECT    "
        sql = sql & NomeTabella & ".ID,   "
        sql = sql & NomeTabella & ".IdDebito,  "
        sql = sql & NomeTabella & ".IdFornitore,  "
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & NomeTabella & ".NRrate,  "
        sql = sql & NomeTabella & ".RataNr,  "
        sql = sql & NomeTabella & ".IdData,  "
        sql = sql & NomeTabella & ".DataPagamento AS Scadenza,"
        sql = sql & NomeTabella & ".DataPagato AS Pagato,"
        sql = sql & NomeTabella & ".ImportoPagamento ,  "
        sql = sql & NomeTabella & ".ImportoPagato, "
        sql = sql & vbCrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) As Saldo, "

        sql = sql & NomeTabella & ".IdPagamento,"
        sql = sql & NomeTabella & ".idtransazione, "
        sql = sql & vbCrLf & " " & NomeTabellaTotali & ".Descrizione,"
        sql = sql & NomeTabella & ".note"

        sql = sql & vbCrLf & " FROM  " & NomeTabella
        sql = sql & vbCrLf & " left JOIN " & NomeTabellaTotali & " ON " & NomeTabella & ".iddebito = " & NomeTabellaTotali & ".IdDebito "
        sql = sql & vbCrLf & " INNER JOIN contatti ON " & NomeTabella & ".IdFornitore = contatti.IdContatto "

        ' AND binds before OR, so the grid lists the customer's rows that have an instalment
        ' amount and a non-zero Saldo, plus the customer's rows whose idtransazione is 0 or equals
        ' the current transaction.
        sql = sql & vbCrLf & " where "
        sql = sql & NomeTabella & ".idFornitore = " & Id_Cliente
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " Not " & NomeTabella & ".ImportoPagamento Is Null"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) <>0 "
        sql = sql & vbCrLf & " or "
        sql = sql & NomeTabella & ".idFornitore = " & Id_Cliente
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & "  (" & NomeTabella & ".idtransazione =0"
        sql = sql & vbCrLf & "  or " & NomeTabella & ".idtransazione =" & Id_Transizione & ")"

        ' Ordered by due date, then payment date, issue date and instalment number.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & NomeTabella & ".DataPagamento,"
        sql = sql & NomeTabella & ".DataPagato,"
        sql = sql & NomeTabella & ".IdData,  "
        sql = sql & NomeTabella & ".RataNr  "

        ' Apri_Cs prepares cs. A new DataTable is loaded from the reader and bound through a new
        ' BindingSource, and the grid is made writable only while its columns are set up.
        Apri_Cs()
        Scadenze = New DataTable
        Command02 = CType(cs.CreateCommand, SqlCommand)
        Command02.CommandText = sql
        StringaExportDataGrid2 = Command02.CommandText
        Scadenze.Clear()
        Scadenze.Load(Command02.ExecuteReader())
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim BS1 As New BindingSource(Scadenze, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = BS1
        If DataGrid2.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGrid2.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif",
                                     10.2F, GraphicsUnit.Pixel)
            Next


        End If
        ' A RowTemplate height of 19 applies to rows created later; F12 in the grid restores the
        ' same height.
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)
        DataGrid2.ReadOnly = True
        On Error Resume Next
        On Error Resume Next
        ' When IsNothing.isNT returns True for the row count, the position is saved and the query
        ' runs again, ordered by IdData first, into a new Scadenze table. DataGrid2 is then bound
        ' to BS1 again.
        If IsNothing.isNT(DataGrid2.Rows.Count) = True Then
            On Error Resume Next
            PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
            PosDgv2 = 0
            PosDgv2 = DataGrid2.CurrentRow.Index

            sql = "SELECT    "
            sql = sql & NomeTabella & ".ID,   "
            sql = sql & NomeTabella & ".IdDebito,  "
            sql = sql & NomeTabella & ".IdFornitore,  "
            sql = sql & vbCrLf & " contatti.NomeSocietà,"
            sql = sql & NomeTabella & ".NRrate,  "
            sql = sql & NomeTabella & ".RataNr,  "
            sql = sql & NomeTabella & ".IdData,  "
            sql = sql & NomeTabella & ".DataPagamento AS Scadenza,"
            sql = sql & NomeTabella & ".DataPagato AS Pagato,"
            sql = sql & NomeTabella & ".ImportoPagamento ,  "
            sql = sql & NomeTabella & ".ImportoPagato, "
            sql = sql & vbCrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) As Saldo, "

            sql = sql & NomeTabella & ".IdPagamento,"
            sql = sql & NomeTabella & ".idtransazione, "
            sql = sql & vbCrLf & " " & NomeTabellaTotali & ".Descrizione,"
            sql = sql & NomeTabella & ".note"

            sql = sql & vbCrLf & " FROM  " & NomeTabella
            sql = sql & vbCrLf & " left JOIN " & NomeTabellaTotali & " ON " & NomeTabella & ".iddebito = " & NomeTabellaTotali & ".IdDebito "
            sql = sql & vbCrLf & " INNER JOIN contatti ON " & NomeTabella & ".IdFornitore = contatti.IdContatto "

            sql = sql & vbCrLf & " where "
            sql = sql & NomeTabella & ".idFornitore = " & Id_Cliente
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " Not " & NomeTabella & ".ImportoPagamento Is Null"
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) <>0 "
            sql = sql & vbCrLf & " or "
            sql = sql & NomeTabella & ".idFornitore = " & Id_Cliente
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "  (" & NomeTabella & ".idtransazione =0"
            sql = sql & vbCrLf & "  or " & NomeTabella & ".idtransazione =" & Id_Transizione & ")"

            sql = sql & vbCrLf & " ORDER BY "
            ' This second query orders by IdData before the due and payment dates.
            sql = sql & NomeTabella & ".IdData,  "
            sql = sql & NomeTabella & ".DataPagamento ,"
            sql = sql & NomeTabella & ".DataPagato,"
            sql = sql & NomeTabella & ".RataNr  "

            Apri_Cs()
            Scadenze = New DataTable
            Command02 = CType(cs.CreateCommand, SqlCommand)
            Command02.CommandText = sql
            StringaExportDataGrid2 = Command02.CommandText
            Scadenze.Clear()
            Scadenze.Load(Command02.ExecuteReader())
            Command02.Dispose()
            DataGrid2.InitializeLifetimeService()
            DataGrid2.ReadOnly = False
            DataGrid2.DataSource = BS1
            If DataGrid2.DataSource IsNot Nothing Then
                For Each c As DataGridViewColumn In DataGrid2.Columns
                    c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                    c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif",
                                         10.2F, GraphicsUnit.Pixel)
                Next

            End If
            DataGrid2.RowTemplate.Height = 19
            Cs_close(cs, Command02)
            DataGrid2.ReadOnly = True
            On Error Resume Next
            On Error Resume Next
        End If


        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Translates the captions, fixes both table names to clientiincassi, removes this
    ''' transaction's rows with idDebito 0 or null left by an earlier session, clears the running
    ''' totals and shows the receipt.
    ''' </summary>
    Private Sub FrmScadenziarioManualeCliente_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormFrmScadenziarioManualeCliente()
        On Error Resume Next
        NomeTabella = "clientiincassi"
        NomeTabellaTotali = "clientiincassi"

        ' This deletion must come before Visualizza_movimento; otherwise leftover free payments
        ' would be counted in TotaleRegistrato.
        sql = "delete from  " & NomeTabella
        sql = sql & vbCrLf & " where (idTransazione = " & Id_Transizione
        sql = sql & vbCrLf & " and  IdDebito = 0)"
        sql = sql & vbCrLf & " or (idTransazione = " & Id_Transizione
        sql = sql & vbCrLf & " and  IdDebito is null)"
        EseguiSqlComm(sql)
        Totale_Pagamento = 0
        Totale_Registrato = 0
        Rata_Pagato = 0

        Rata_Precedente = 0
        Importo_Adesso = 0
        Importo_Residuo = 0
        Visualizza_movimento()
    End Sub

    ''' <summary>
    ''' Column indexes follow the SELECT order of the grid queries, from ID at 0 to note at 15, so
    ''' any change to that column list must also change these indexes.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        With DataGrid2

            ' The loop starts at 1, so column 0 keeps its own ReadOnly flag; the grid as a whole
            ' is set read-only after each load.
            For i = 1 To .Columns.Count - 1
                .Columns(i).ReadOnly = True
            Next i
            .Columns(0).HeaderText = "Id*"
            .Columns(1).HeaderText = "Iddebito"
            .Columns(2).HeaderText = "idCreditore"
            .Columns(3).HeaderText = "Creditore"
            .Columns(4).HeaderText = "  Nr." & vbCrLf & " Rate"
            .Columns(5).HeaderText = " Rata" & vbCrLf & "  Nr."
            .Columns(6).HeaderText = " Data" & vbCrLf & "Emiss."
            .Columns(7).HeaderText = " Data " & vbCrLf & " Scad."
            .Columns(8).HeaderText = " Data " & vbCrLf & " P.to"
            .Columns(9).HeaderText = " Importo" & vbCrLf & "  Rate"
            .Columns(10).HeaderText = " Importo" & vbCrLf & " Pagato "
            .Columns(11).HeaderText = " Importo " & vbCrLf & " Saldo"
            .Columns(12).HeaderText = " idpagamento"
            .Columns(13).HeaderText = " idtransazione"
            .Columns(14).HeaderText = " Descrizione debito"
            .Columns(15).HeaderText = " Descrizione rata"

            ' Ids, the customer and the instalment count are hidden; only dates, amounts and
            ' descriptions are shown.
            .Columns(0).Visible = False
            .Columns(1).Visible = False
            .Columns(2).Visible = False
            .Columns(3).Visible = False
            .Columns(4).Visible = False
            .Columns(5).Width = 60
            .Columns(6).Width = 95
            .Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(7).Width = 95
            .Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(8).Width = 95
            .Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(9).Width = 100
            .Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(10).Width = 100
            .Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(11).Width = 100
            .Columns(11).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(12).Visible = False
            .Columns(13).Visible = False
            .Columns(14).Width = 270
            .Columns(15).Width = 270

        End With

        ' The amount columns show four decimals, although the saved amounts are rounded or
        ' formatted to two.
        DataGrid2.Columns(9).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid2.Columns(10).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid2.Columns(11).DefaultCellStyle.Format = "#,##0.0000"
        On Error Resume Next
        ' Restores the first displayed row and reselects the saved row. Errors, such as an index
        ' past the end of a shorter list, are skipped.
        If IsNothing.isNT(PosDgv2) = False Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True
        End If

    End Sub
    ''' <summary>
    ''' Copies the current grid row into the input fields and proposes an amount to pay.
    ''' </summary>
    Private Sub Visualizza()

        If IsNothing.isNT(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("id").Value) = True Then
            Exit Sub
        End If
        On Error Resume Next
        ' C_Pagamento holds the row id while Calcola_totali runs just below, and keeps it for
        ' Salvataggio.
        C_Pagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("id").Value
        Calcola_totali()
        ' An empty residual is set to "0,00" so that the CDbl comparison below has a number.
        If IsNothing.isNT(ResiduoPagato.Text) = True Then
            ResiduoPagato.Text = "0,00"
        End If
        If IsNothing.isNT(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("saldo").Value) = False Then

            ' The proposed amount is the smaller of the row's Saldo and the receipt's residual.
            ' Example: Saldo 250 with residual 180 proposes 180; Saldo 100 proposes 100.
            If DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("saldo").Value > CDbl(ResiduoPagato.Text) + CDbl(0) Then
                ImportoRataPagato.Text = FormatNumber(ResiduoPagato.Text, 2)
            Else
                ImportoRataPagato.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("saldo").Value, 2)
            End If
        End If

        If IsNothing.isNT(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idDebito").Value) = False Then
            C_Debito = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idDebito").Value
        Else
            C_Debito = 0
        End If
        If IsNothing.isNT(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IDPagamento").Value) = False Then
            C_Pagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("id").Value
        End If

        If IsNothing.isNT(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("iddata").Value) = False Then
            ' The row's iddata is placed in DataPagato as a short date.
            DataPagato.Text = FormatDateTime(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("iddata").Value, DateFormat.ShortDate)
        End If
        If IsNothing.isNT(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataPagamento").Value) = False Then
            DataScadenza.Text = FormatDateTime(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("scadenza").Value, DateFormat.ShortDate)
        End If
        If IsNothing.isNT(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("RataNr").Value) = False Then
            RataNr.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("RataNr").Value
        End If
        If IsNothing.isNT(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("NrRate").Value) = False Then
            NrRate.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("NrRate").Value
        End If
        ' ImportoRata shows the open balance Saldo, not the original ImportoPagamento.
        If IsNothing.isNT(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("saldo").Value) = False Then
            ImportoRata.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("saldo").Value, 2)
        End If

    End Sub
    ''' <summary>
    ''' Closing releases the shared recordsets through Close_rrcd and shows FrmScadenziarioManuale
    ''' again.
    ''' </summary>
    Private Sub FrmScadenziarioManualeCliente_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Close_rrcd()
        FrmScadenziarioManuale.Visible = True
    End Sub
    ''' <summary>
    ''' On entering the amount box, closes the form when IsNothing.isNT returns True for
    ''' ResiduoPagato. Otherwise it reads the registered total, proposes the residual when the
    ''' amount is empty, defaults RataNr and NrRate to 1 and selects the text for overwriting.
    ''' </summary>
    Private Sub ImportoRataPagato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoRataPagato.Enter

        On Error Resume Next
        On Error Resume Next
        If IsNothing.isNT(ResiduoPagato.Text) = True Then
            Me.Close()
            Exit Sub
        End If
        Totale_Registrato = CDbl(TotaleRegistrato.Text) + CDbl(0)

        If IsNothing.isNT(ImportoRataPagato.Text) = True Then
            ImportoRataPagato.Text = FormatNumber(ResiduoPagato.Text, 2)
        End If
        If IsNothing.isNT(RataNr.Text) = True Then
            RataNr.Text = "1"
        End If

        If IsNothing.isNT(NrRate.Text) = True Then
            NrRate.Text = "1"
        End If
        With ImportoRataPagato
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) commits the amount. ControllaVirgola receives the text, which is then
    ''' formatted to two decimals and saved, and the grid and totals are refreshed.
    ''' </summary>
    Private Sub ImportoRataPagato_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoRataPagato.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            If IsNothing.isNT(ImportoRataPagato.Text) = False Then
                ImportoConVirgola = ImportoRataPagato.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoRataPagato.Text = FormatNumber(ImportoConVirgola, 2)
                Salvataggio()
                On Error Resume Next
                On Error Resume Next
                On Error Resume Next

                Ridimensiona()
                Calcola_totali()

                ImportoRataPagato.Focus()

            Else
                ' An empty amount is reset to 0 without saving.
                ImportoRataPagato.Text = FormatNumber(0, 2)
                ImportoRataPagato.Focus()
            End If

            ' Compares two FormatNumber texts: when the registered total reaches the receipt
            ' total, for example both 500 with two decimals, the form closes.
            If TotalePagamento.Text = TotaleRegistrato.Text Then
                Me.Close()
            End If


        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then
            Exit Sub
        Else

            If eventArgs.KeyCode = Keys.F12 Then

                ' F12 puts the height of the rows shown, and of rows created later, back to 19.
                DataGrid2.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid2.Rows
                    r.Height = 19
                Next


            Else

            End If
        End If
    End Sub
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Sets captions by Id_LinguaClient: EN, ES, PO and FR have their own texts, and any other
    ''' value gets the Italian ones.
    ''' </summary>
    Private Sub TraduciFormFrmScadenziarioManualeCliente()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case ("EN")
                Command1.Text = "Reset rate"
                Command2.Text = "Automatic"
                Frame3.Text = "Payment"
                Label1.Text = "Description"
                Label10.Text = "Amount paid"
                Label11.Text = "Amount Entered"
                Label12.Text = "Payment Date"
                Label2.Text = "Date of Issue"
                Label21.Text = "Timetable Deb/Credits"
                Label3.Text = "Amount for Installments"
                Label4.Text = "Residual payment"
                Label5.Text = "Due Date"
                Label6.Text = "Inst. nr."
                Label7.Text = "Previous Installments Amount"
                Label8.Text = "Amount"
                Label9.Text = "Of"
            Case ("ES")
                Command1.Text = "Reajusta tasas"
                Command2.Text = "Automática"
                Frame3.Text = "Pago"
                Label1.Text = "Descripción"
                Label10.Text = "Monto pagado"
                Label11.Text = "Importe Grabado"
                Label12.Text = "Fecha de pago"
                Label2.Text = "Fecha de Emisión"
                Label21.Text = "Programación"
                Label3.Text = "Importe de la tasa"
                Label4.Text = "Pago residual"
                Label5.Text = "Fecha De Vencimiento"
                Label6.Text = "Entrega nr."
                Label7.Text = "Monto Anterior"
                Label8.Text = "Importe"
                Label9.Text = "De"
            Case ("PO")
                Command1.Text = "Taxa de reajuste"
                Command2.Text = "Automático"
                Frame3.Text = "Pago"
                Label1.Text = "Descrição"
                Label10.Text = "Quantia paga"
                Label11.Text = "Valor registrado"
                Label12.Text = "Data De Pagamento"
                Label2.Text = "Data de emissão"
                Label21.Text = "Períodos de pagamento"
                Label3.Text = "Valor Vencimento"
                Label4.Text = "Pagamento Residual"
                Label5.Text = "Data De Validade"
                Label6.Text = "Parcela nr."
                Label7.Text = "Montante Rata anterior"
                Label8.Text = "Valor"
                Label9.Text = "A"
            Case ("FR")
                Command1.Text = "Initialiser taux"
                Command2.Text = "Automatique"
                Frame3.Text = "Paie"
                Label1.Text = "Description"
                Label10.Text = "Montant payé"
                Label11.Text = "Montant Entrez"
                Label12.Text = "Date de Paiement"
                Label2.Text = "Date de publication"
                Label21.Text = "Calendrier"
                Label3.Text = "Montant Echéance"
                Label4.Text = "Paiement résiduel"
                Label5.Text = "Date D'Expiration"
                Label6.Text = "Tranche Nr."
                Label7.Text = "Montant Rata précédente"
                Label8.Text = "Montant"
                Label9.Text = "Au"
            Case Else
                Command1.Text = "Azzera rate"
                Command2.Text = "Automatico"
                Frame3.Text = "Pagamento"
                Label1.Text = "Descrizione"
                Label10.Text = "Importo pagato"
                Label11.Text = "Importo Registrato"
                Label12.Text = "Data pagamento"
                Label2.Text = "Data emissione"
                Label21.Text = "Scadenziario"
                Label3.Text = "Importo Scadenza"
                Label4.Text = "Residuo pagamento"
                Label5.Text = "Data Scadenza"
                Label6.Text = "Rata nr."
                Label7.Text = "Rata Importo precedente"
                Label8.Text = "Importo"
                Label9.Text = "Di"
        End Select
    End Sub
End Class
