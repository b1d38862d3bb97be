' Lets the user spread the amount of one bank transaction over a supplier's payment instalments
' stored in FornitoriPagamenti, stepping through the transactions held in the shared record set
' rrcd8 one at a time. Load calls Visualizza_movimento, which reads the current rrcd8 row into the
' class fields (supplier, transaction, total), then runs Calcola_totali for the registered and
' residual sums and Ridimensiona to fill DataGrid2 with that supplier's instalments.
' Double-clicking a grid row runs Visualizza, which copies the row into the edit fields and
' decides whether it is edited in place or split off. Pressing Enter or Tab in ImportoRataPagato
' runs Salvataggio, reloads the grid and totals, and once the whole total is registered,
' Registra_Prossimo moves rrcd8 forward or closes the form. Every step reads and writes the same
' class fields, so Visualizza_movimento must run before Ridimensiona and Calcola_totali, whose
' queries filter on C_fornitore and C_transazione.
Imports ADODB
Imports System.Data.SqlClient
Friend Class FrmFornitoriDebitiScadenzeInserimento
	Inherits System.Windows.Forms.Form
    Dim C_Saldo As Decimal
    ''' <summary>
    ''' Set to Nothing in several places and then formatted into ImportoPagatoPrecedente; Nothing
    ''' for a Decimal is 0, so that box shows zero with two decimals.
    ''' </summary>
    Dim AccontoPrecedente As Decimal
    ''' <summary>
    ''' Replaced by a new command from cs.CreateCommand on each Ridimensiona call and disposed once
    ''' the grid's DataTable has been loaded.
    ''' </summary>
    Dim Command02 As New SqlCommand
    ''' <summary>
    ''' PosDgv2 and PosStart2 record the selected row index and the first visible row on a grid
    ''' double-click; Ridimensiona uses them to restore the scroll position and selection after it
    ''' rebinds the grid.
    ''' </summary>
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    ''' <summary>
    ''' Receives the SQL text that last filled DataGrid2.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' Id of a grid row belonging to a different transaction that Visualizza has chosen to split.
    ''' Salvataggio inserts a new row for the entered amount and subtracts the same amount from this
    ''' row's ImportoPagamento. It is then set back to 0.
    ''' </summary>
    Dim Id_Pagamento_Old As Double
    ''' <summary>
    ''' Debt id taken from grid cell 1. A newly inserted payment row receives it, and Salvataggio
    ''' uses it to recount the instalments of that debt.
    ''' </summary>
    Dim Id_Debito As Double
    ''' <summary>
    ''' Id of the FornitoriPagamenti row being edited. When IsNt holds for it, Salvataggio inserts a
    ''' new row instead of updating one.
    ''' </summary>
    Dim Id_Pagamento As Double
    Dim NumeroRigaTemp As Double
    ''' <summary>
    ''' Importo_Adesso holds the amount currently typed in ImportoRataPagato; Rata_Pagato copies it
    ''' inside Calcola_totali.
    ''' </summary>
    Dim Importo_Adesso As Double
    Dim Rata_Pagato As Double
    Dim Totale_Pagamento As Double
    Dim Totale_Registrato As Double
    Dim Rata_Precedente As Double
    Dim Importo_Residuo As Double
    ''' <summary>
    ''' Receives the raw text of ImportoRataPagato so that ControllaVirgola can work on it before
    ''' FormatNumber turns it into a two-decimal amount.
    ''' </summary>
    Dim ImportoConVirgola As String
    Dim C_fornitore As Integer
    Dim C_ProgettoRendiconto As Integer
    ''' <summary>
    ''' Payment-terms id written into each saved row. It comes from CaricaValore on Contatti, falls
    ''' back to 1, and is replaced by grid cell 12 when a row is selected.
    ''' </summary>
    Dim C_Pagamento As Double
    Dim N_riga As Double
    ''' <summary>
    ''' Transaction id of the current rrcd8 row. It filters the totals query, the grid query and the
    ''' reset, and it is written into every saved payment row.
    ''' </summary>
    Dim C_transazione As Double
    ''' <summary>
    ''' Reads the total to allocate from TotalePagamento, queries what is already registered for
    ''' this transaction and supplier, and shows the registered amount and the residual. It then
    ''' proposes an amount for the selected grid row, defaults the instalment numbers to 1 and
    ''' selects the amount text. On Error Resume Next skips any failing line, so a missing current
    ''' grid row only skips the proposal.
    ''' </summary>
    Private Sub Calcola_totali()
        On Error Resume Next
        Totale_Pagamento = 0
        ResiduoPagato.Text = FormatNumber(Totale_Pagamento, 2)
        If IsNt(C_transazione) Then
            Exit Sub
        End If
        ' The grouping is by transaction and supplier, so at most one row comes back. No row means
        ' nothing is registered yet, and the residual is the whole payment.
        ' The instalment being edited (Id_Pagamento) counts as not yet registered.
        TblInput3 = "SELECT SUM(case when id = " & Id_Pagamento & " then 0 else ImportoPagato end) as Totale_Registrato, SUM(ImportoPagamento) as Pagamento"
        TblInput3 = TblInput3 & " From FornitoriPagamenti"
        TblInput3 = TblInput3 & " Where idtransazione = " & C_transazione
        TblInput3 = TblInput3 & " and idFornitore = " & C_fornitore
        TblInput3 = TblInput3 & " group by idtransazione,"
        TblInput3 = TblInput3 & " idFornitore"
        rrcd23.Open(TblInput3, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        TotaleRegistrato.Text = FormatNumber(0, 2)
        Totale_Pagamento = 0
        ResiduoPagato.Text = FormatNumber(Totale_Pagamento, 2)
        ' The total comes from the text box that Visualizza_movimento filled, not from the field,
        ' so the box must be set before this method runs. The + 0 keeps the value numeric.
        If IsNt(TotalePagamento.Text) = False Then
            Totale_Pagamento = CDbl(TotalePagamento.Text) + 0
        End If
        ' A previous instalment amount is only taken while an existing row is being edited; for a
        ' new row it is 0.
        If IsNt(ImportoPagatoPrecedente.Text) = False And IsNt(Id_Pagamento) = False Then
            Rata_Precedente = CDbl(ImportoPagatoPrecedente.Text) + 0
        Else
            Rata_Precedente = 0
        End If
        If IsNt(ImportoRataPagato.Text) = False Then
            Importo_Adesso = CDbl(ImportoRataPagato.Text) + 0
        Else
            Importo_Adesso = 0
        End If
        If rrcd23.EOF = False And rrcd23.BOF = False Then
            ResiduoPagato.Text = FormatNumber(Totale_Pagamento - rrcd23.Fields("Totale_Registrato").Value, 2)
            If IsNt(rrcd23.Fields("Totale_Registrato").Value) = False Then
                TotaleRegistrato.Text = FormatNumber(rrcd23.Fields("Totale_Registrato").Value, 2)
            End If
            Rata_Pagato = Importo_Adesso + 0
            ResiduoPagato.Text = FormatNumber(Totale_Pagamento - rrcd23.Fields("Totale_Registrato").Value, 2)
            If IsNt(DataGrid2.Rows.Count) = False And IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value) = False Then
                ' If the selected row's Saldo is not above the residual of the transaction, the
                ' Saldo is proposed. Otherwise the residual of the transaction is proposed.
                If DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value < Totale_Pagamento - rrcd23.Fields("Totale_Registrato").Value Or DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value = Totale_Pagamento - rrcd23.Fields("Totale_Registrato").Value Then
                    ' For example, a total of 1000 with 600 registered leaves 400: a Saldo of 250
                    ' is proposed as 250, and a Saldo of 500 is cut down to 400.
                    ImportoRataPagato.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value, 2)
                Else
                    ImportoRataPagato.Text = FormatNumber(Totale_Pagamento - rrcd23.Fields("Totale_Registrato").Value, 2)
                End If
            End If
        Else
            ' With no registered row the residual equals the whole total, and TotaleRegistrato
            ' keeps the 0 set above.
            ResiduoPagato.Text = FormatNumber(Totale_Pagamento, 2)
        End If
        ' rrcd23 is reopened on every call, and ADODB will not open a record set that is still
        ' open, so it is closed here.
        rrcd23.Close()
        If IsNt(RataNr.Text) Then
            RataNr.Text = "1"
        End If
        If IsNt(NrRate.Text) Then
            NrRate.Text = "1"
        End If
        ' Focusing the box with all its text selected lets the next keystroke replace the proposed
        ' amount.
        ImportoRataPagato.Focus()
        ImportoRataPagato.SelectionStart = 0
        ImportoRataPagato.SelectionLength = Len(ImportoRataPagato.Text)
    End Sub
    ''' <summary>
    ''' Saves the amount in ImportoRataPagato to FornitoriPagamenti for the current transaction and
    ''' supplier, by updating row Id_Pagamento or adding a row when IsNt holds for it. It then
    ''' rewrites NrRate for the whole debt, lowers a split row's amount when one was chosen, and
    ''' clears the edit state through Azzera. An empty amount shows S_NonCompleto and saves nothing.
    ''' </summary>
    Private Sub Salvataggio()
        If IsNt(ImportoRataPagato.Text) = True Then
            MsgBox(S_NonCompleto)
            ImportoRataPagato.Focus()
            Exit Sub
        Else
            On Error Resume Next
            On Error Resume Next
            ' Only a new row receives idDebito; an updated row keeps the debt it already had.
            If IsNt(Id_Pagamento) = True Then
                TblInput = " select * from fornitoripagamenti"
                rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1.AddNew()
                rrcd1.Fields("idDebito").Value = Id_Debito
            Else
                TblInput = " select * from fornitoripagamenti where id = " & Id_Pagamento
                rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1.MoveFirst()
            End If
            rrcd1.Fields("idFornitore").Value = C_fornitore
            rrcd1.Fields("NrRate").Value = NrRate.Text
            rrcd1.Fields("iddata").Value = DataPagato.Text
            rrcd1.Fields("IDPagamento").Value = C_Pagamento
            rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd1.Fields("RataNr").Value = RataNr.Text
            ' A description containing "Rilevata" is replaced, both in the box and in the note, by
            ' "Pagamento fattura".
            If Descrizione.Text Like "*Rilevata*" Then
                Descrizione.Text = "Pagamento fattura"
            End If
            rrcd1.Fields("Note").Value = Descrizione.Text
            ' An empty note is stored as "Saldo fattura".
            If IsNt(rrcd1.Fields("Note").Value) = True Then
                rrcd1.Fields("Note").Value = "Saldo fattura"
            End If
            ' iddata ends up as the issue date when DataEmissione is filled and as the payment
            ' date otherwise, overwriting the value set a few lines above.
            If IsNt(DataEmissione.Text) = False Then
                rrcd1.Fields("iddata").Value = DataEmissione.Text
            Else
                rrcd1.Fields("iddata").Value = DataPagato.Text
            End If
            ' DataPagamento, shown in the grid as Scadenza, is only filled when empty, so an
            ' existing due date survives an edit.
            If IsNt(rrcd1.Fields("DataPagamento").Value) = True Then
                rrcd1.Fields("DataPagamento").Value = DataPagato.Text
            End If
            rrcd1.Fields("DataPagato").Value = DataPagato.Text
            ' The instalment amount is only set on a new row or when it is empty. An edit changes
            ' just ImportoPagato, so the grid's Saldo, ImportoPagamento minus ImportoPagato,
            ' reflects the new payment: an instalment of 500 paid 200 shows a Saldo of 300.
            If IsNt(rrcd1.Fields("ImportoPagamento").Value) = True Or IsNt(Id_Pagamento) = True Then
                rrcd1.Fields("ImportoPagamento").Value = FormatNumber(ImportoRataPagato.Text, 2)
            End If
            ' TriState.False is FormatNumber's leading-digit argument, so an amount below 1 is
            ' formatted without a leading zero.
            rrcd1.Fields("ImportoPagato").Value = FormatNumber(ImportoRataPagato.Text, 2, TriState.False)
            rrcd1.Fields("idtransazione").Value = C_transazione
            rrcd1.Update()
            ' On a failed Update the pending change is cancelled and the method returns before
            ' Azzera, so the entered values stay on screen for another try.
            If Err.Number <> 0 Then
                MsgBox(Err.Description)
                rrcd1.CancelUpdate()
                rrcd1.Close()
                Exit Sub
            End If
            rrcd1.Close()
            On Error Resume Next
            ' Without a debt id there is nothing to recount, so the jump goes straight to the
            ' split handling.
            If IsNt(Id_Debito) = True Then
                GoTo Salta1
            End If
            ' Counts the rows of this debt and writes the count into NrRate on each of them. For
            ' example, adding the third row of a debt sets NrRate to 3 on all three rows.
            sql = " select"
            sql = sql & vbCrLf & " count(IdDebito) as NumeroRate"
            sql = sql & vbCrLf & " from fornitoripagamenti"
            sql = sql & vbCrLf & " GROUP BY IdDebito"
            sql = sql & vbCrLf & " Having (((idDebito) =  " & Id_Debito & "))"
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd0.MoveFirst()
            NrRate.Text = rrcd0.Fields("NumeroRate").Value
            sql = "Update fornitoripagamenti set nrrate = " & Format(NrRate.Text, "") & " where idDebito = " & Id_Debito
            EseguiSqlComm(sql)
            rrcd0.Close()
Salta1:
            ' Only a row chosen by Visualizza from another transaction gets here. The new row has
            ' just been inserted with the entered amount, and the old row's ImportoPagamento drops
            ' by the same amount: an old instalment of 500 with 200 entered leaves 300 there and
            ' 200 on the new row.
            If IsNt(Id_Pagamento_Old) = True Then
                GoTo Salta
            End If
            TblInput3 = "SELECT "
            TblInput3 = TblInput3 & " id,"
            TblInput3 = TblInput3 & " ImportoPagato,"
            TblInput3 = TblInput3 & " ImportoPagamento"
            TblInput3 = TblInput3 & " From FornitoriPagamenti"
            TblInput3 = TblInput3 & " Where ID = " & Id_Pagamento_Old
            rrcd1.Open(TblInput3, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF = False Then
                ' The entered amount passes through Format and CDbl before it is subtracted from
                ' the stored instalment amount.
                rrcd1.Fields("ImportoPagamento").Value = rrcd1.Fields("ImportoPagamento").Value - CDbl(Format(ImportoRataPagato.Text, ""))
                rrcd1.Update()
            End If
            Id_Pagamento_Old = 0
            rrcd1.Close()
Salta:
            Azzera()
        End If
    End Sub
    ''' <summary>
    ''' Clears the row ids and amounts so that the next save inserts a new row, and resets the dates
    ''' to the payment date. C_transazione and C_fornitore are kept, so the same transaction stays
    ''' loaded.
    ''' </summary>
    Private Sub Azzera()
        On Error Resume Next
        Id_Pagamento_Old = 0
        Id_Pagamento = 0
        DataEmissione.Text = DataPagato.Text
        DataScadenza.Text = DataPagato.Text
        RataNr.Text = "1"
        NrRate.Text = "1"
        ImportoRata.Text = FormatNumber(0, 2)
        ImportoRataPagato.Text = FormatNumber(0, 2)
        ImportoPagatoPrecedente.Text = FormatNumber(0, 2)
        AccontoPrecedente = Nothing
        Id_Pagamento = 0
        Id_Debito = 0
    End Sub
    ''' <summary>
    ''' After a Yes to the S_Ask confirmation, runs two SQL statements on the rows of the current
    ''' transaction, goes back to the first rrcd8 row, zeroes the totals and reloads the view and
    ''' the grid.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error Resume Next
        ITA = "Azzero i pagamenti caricati adesso?"
        ENG = "Reset payments ?"
        ESP = "Reset pagos ?"
        POR = "Reset pagamentos ?"
        FRA = "Reset paiements ?"
        If MsgBox(S_Ask, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Sets ImportoPagato to 0, idTransazione to 0 and datapagato to null on every row
            ' carrying this transaction id.
            TblInput = "update fornitoripagamenti set ImportoPagato = 0,"
            TblInput = TblInput & " idTransazione = 0,  datapagato = null"
            TblInput = TblInput & " where idTransazione = " & C_transazione
            EseguiSqlComm(TblInput)
            ' Deletes the rows that carry this transaction id and have an IdDebito of 0 or null.
            TblInput = "delete from  fornitoripagamenti "
            TblInput = TblInput & " where (idTransazione = " & C_transazione
            TblInput = TblInput & " and  IdDebito = 0)"
            TblInput = TblInput & " or (idTransazione = " & C_transazione
            TblInput = TblInput & " and  IdDebito is null)"
            EseguiSqlComm(TblInput)
            ' The record set is moved back to its first row, so the view then shows the first
            ' transaction, not the one that was just reset.
            rrcd8.MoveFirst()
            Totale_Pagamento = 0
            Totale_Registrato = 0
            Rata_Pagato = 0
            Rata_Precedente = 0
            Importo_Adesso = 0
            Importo_Residuo = 0
            Visualizza_movimento()
            Ridimensiona()
            On Error Resume Next
        End If
    End Sub
    ''' <summary>
    ''' Skips to the next transaction through Registra_Prossimo, but only when a supplier, a total,
    ''' a payment date, a project id and a transaction id are all present; if any is missing the
    ''' click does nothing.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNt(C_fornitore) = True Then
            Exit Sub
        End If
        If IsNt(TotalePagamento.Text) = True Then
            Exit Sub
        End If
        If IsNt(DataPagato.Text) = True Then
            Exit Sub
        End If
        If IsNt(C_ProgettoRendiconto) = True Then
            Exit Sub
        End If
        If IsNt(C_transazione) = True Then
            Exit Sub
        End If
        Registra_Prossimo()
    End Sub
    Private Sub DataGrid1_Click()
        Visualizza_movimento()
    End Sub
    ''' <summary>
    ''' The scroll and selection positions are saved for Ridimensiona. Visualizza must run before
    ''' Calcola_totali because it sets Id_Pagamento, which the totals query leaves out.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick
        If IsNt(DataGrid2.Rows.Count) = True Then
            Exit Sub
        End If
        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
        Visualizza()
        Calcola_totali()
    End Sub
    Private Sub Refresh_Datagrid()
        On Error Resume Next
    End Sub
    ''' <summary>
    ''' Loads the current rrcd8 row into the form: supplier, transaction, dates, project,
    ''' description and the total to allocate. It then runs the totals, the grid and the row display
    ''' in that order. It returns early, leaving the rest unchanged, when the row has no transaction
    ''' id or no supplier.
    ''' </summary>
    Private Sub Visualizza_movimento()
        N_riga = 0
        On Error Resume Next
        NumeroRigaTemp = rrcd8.Fields("idtransazione").Value
        N_riga = rrcd8.Fields("idtransazione").Value
        If IsNt(N_riga) = True Then
            Exit Sub
        End If
        If IsNt(rrcd8.Fields("idContatto").Value) = False Then
            C_fornitore = rrcd8.Fields("idContatto").Value
            ' The combo box first receives the contact id and then the company name, so the name
            ' is what stays displayed.
            DataCombo1.Text = rrcd8.Fields("idContatto").Value
            DataCombo1.Text = rrcd8.Fields("nomesocietà").Value
        End If
        If IsNt(C_fornitore) = True Then
            Exit Sub
        End If
        C_transazione = rrcd8.Fields("idtransazione").Value
        N_riga = rrcd8.Fields("idtransazione").Value
        ' The issue date falls back to the transaction date when the invoice date is empty.
        If IsNt(rrcd8.Fields("DataFattura").Value) = False Then
            DataEmissione.Text = rrcd8.Fields("DataFattura").Value
        Else
            DataEmissione.Text = rrcd8.Fields("DataTransazione").Value
        End If
        DataPagato.Text = rrcd8.Fields("DataTransazione").Value
        C_ProgettoRendiconto = rrcd8.Fields("idprogettorendiconto").Value
        Descrizione.Text = rrcd8.Fields("Description").Value
        CaricaCB(DataCombo1, "SELECT  IdContatto, NomeSocietà, idpagamento,IdTipoAnagrafica From contatti where idcontatto = " & C_fornitore, "nomesocietà", "idcontatto")
        On Error Resume Next
        C_Pagamento = (CaricaValore("Contatti", "idpagamento", "idcontatto", C_fornitore))
        If IsNt(C_Pagamento) = True Then C_Pagamento = 1
        Dim TipoAnag As Double
        TipoAnag = (CaricaValore("Contatti", "idtipoanagrafica", "idcontatto", C_fornitore))
        ' The sign depends on idtipoanagrafica: above 1 the total is deposits minus withdrawals,
        ' otherwise withdrawals minus deposits. For example, withdrawals of 1200 and deposits of 0
        ' on a contact of type 1 give a total of 1200.
        If TipoAnag > 1 Then
            ' An IdValuta of 1001 selects the eurodepositi and europrelievi columns; any other
            ' value uses importodepositi and importoprelievi.
            If rrcd8.Fields("IdValuta").Value = 1001 Then
                TotalePagamento.Text = FormatNumber(rrcd8.Fields("eurodepositi").Value - rrcd8.Fields("europrelievi").Value, 2)
                Totale_Pagamento = rrcd8.Fields("eurodepositi").Value - rrcd8.Fields("europrelievi").Value
            Else
                TotalePagamento.Text = FormatNumber(rrcd8.Fields("importodepositi").Value - rrcd8.Fields("importoprelievi").Value, 2)
                Totale_Pagamento = rrcd8.Fields("importodepositi").Value - rrcd8.Fields("importoprelievi").Value
            End If
        Else
            If rrcd8.Fields("IdValuta").Value = 1001 Then
                TotalePagamento.Text = FormatNumber(rrcd8.Fields("europrelievi").Value - rrcd8.Fields("eurodepositi").Value, 2)
                Totale_Pagamento = rrcd8.Fields("europrelievi").Value - rrcd8.Fields("eurodepositi").Value
            Else
                TotalePagamento.Text = FormatNumber(rrcd8.Fields("importoprelievi").Value - rrcd8.Fields("importodepositi").Value, 2)
                Totale_Pagamento = rrcd8.Fields("importoprelievi").Value - rrcd8.Fields("importodepositi").Value
            End If
        End If
        ' Calcola_totali reads TotalePagamento.Text, so it has to run after the total is set
        ' above; Ridimensiona then needs C_fornitore and C_transazione from this method.
        Calcola_totali()
        My.Forms.CondizioniPagamento.Refresh()
        Ridimensiona()
        If IsNt(DataGrid2.Rows.Count) = False Then
            Visualizza()
        End If
    End Sub
    ''' <summary>
    ''' Translates the captions, zeroes the running amounts and shows the transaction at the current
    ''' position of rrcd8.
    ''' </summary>
    Private Sub FrmFornitoriDebitiScadenzeInserimento_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormFrmFornitoriDebitiScadenzeInserimento()
        On Error Resume Next
        Totale_Pagamento = 0
        Totale_Registrato = 0
        Rata_Pagato = 0
        Rata_Precedente = 0
        Importo_Adesso = 0
        Importo_Residuo = 0
        Visualizza_movimento()
    End Sub
    ''' <summary>
    ''' Rebuilds DataGrid2 from FornitoriPagamenti joined to Fornitoridebiti and contatti, loaded
    ''' into the shared DataTable Scadenze and bound through a BindingSource. It adds filter header
    ''' cells, sets captions, widths and formats by column index, and restores the saved scroll
    ''' position and selection.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        tblinput1 = "SELECT    "
        tblinput1 = tblinput1 & " FornitoriPagamenti.ID,   "
        tblinput1 = tblinput1 & " FornitoriPagamenti.IdDebito,  "
        tblinput1 = tblinput1 & " FornitoriPagamenti.IdFornitore,  "
        tblinput1 = tblinput1 & " contatti.NomeSocietà,"
        tblinput1 = tblinput1 & " FornitoriPagamenti.NRrate,  "
        tblinput1 = tblinput1 & " FornitoriPagamenti.RataNr,  "
        tblinput1 = tblinput1 & " FornitoriPagamenti.IdData,  "
        tblinput1 = tblinput1 & " FornitoriPagamenti.DataPagamento AS Scadenza,"
        tblinput1 = tblinput1 & " FornitoriPagamenti.DataPagato AS Pagato,"
        tblinput1 = tblinput1 & " FornitoriPagamenti.ImportoPagamento ,  "
        tblinput1 = tblinput1 & " FornitoriPagamenti.ImportoPagato, "
        ' The computed Saldo column is read by name in Calcola_totali and Visualizza, so it must
        ' keep this alias.
        tblinput1 = tblinput1 & " (FornitoriPagamenti.ImportoPagamento - FornitoriPagamenti.importoPagato) As Saldo, "
        tblinput1 = tblinput1 & " FornitoriPagamenti.IdPagamento,"
        tblinput1 = tblinput1 & " FornitoriPagamenti.idtransazione, "
        tblinput1 = tblinput1 & " Fornitoridebiti.Descrizione,"
        tblinput1 = tblinput1 & " FornitoriPagamenti.note"
        tblinput1 = tblinput1 & " FROM  FornitoriPagamenti "
        ' The inner joins leave out any payment row whose IdDebito has no match in Fornitoridebiti
        ' or whose supplier has no contact row.
        tblinput1 = tblinput1 & " inner JOIN Fornitoridebiti ON FornitoriPagamenti.iddebito = Fornitoridebiti.IdDebito "
        tblinput1 = tblinput1 & " INNER JOIN contatti ON FornitoriPagamenti.IdFornitore = contatti.IdContatto "
        ' AND binds tighter than OR, so the filter keeps this supplier's rows that have an amount
        ' and a non-zero Saldo, or this supplier's rows of the current transaction. A fully paid
        ' row of another transaction is hidden, while one of this transaction is shown. When IsNt
        ' holds for C_transazione, the second branch matches every row of the supplier.
        tblinput1 = tblinput1 & " where "
        tblinput1 = tblinput1 & " FornitoriPagamenti.idFornitore = " & C_fornitore
        tblinput1 = tblinput1 & " and "
        tblinput1 = tblinput1 & " Not FornitoriPagamenti.ImportoPagamento Is Null"
        tblinput1 = tblinput1 & " and "
        tblinput1 = tblinput1 & " (FornitoriPagamenti.ImportoPagamento - FornitoriPagamenti.importoPagato) <>0 "
        tblinput1 = tblinput1 & " or "
        tblinput1 = tblinput1 & " FornitoriPagamenti.idFornitore = " & C_fornitore
        If IsNt(C_transazione) = False Then
            tblinput1 = tblinput1 & " and "
            tblinput1 = tblinput1 & "  FornitoriPagamenti.idtransazione =" & C_transazione
        End If
        ' Rows are ordered by due date, then payment date, issue date and instalment number.
        tblinput1 = tblinput1 & " ORDER BY "
        tblinput1 = tblinput1 & " FornitoriPagamenti.DataPagamento,"
        tblinput1 = tblinput1 & " FornitoriPagamenti.DataPagato,"
        tblinput1 = tblinput1 & " FornitoriPagamenti.IdData,  "
        tblinput1 = tblinput1 & " FornitoriPagamenti.RataNr  "
        Apri_Cs()
        Scadenze = New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = tblinput1
        StringaExportDataGrid2 = Command02.CommandText
        Scadenze.Clear()
        Scadenze.Load(Command02.ExecuteReader)
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim BS As New BindingSource(Scadenze, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = BS
        If Not (DataGrid2.DataSource Is Nothing) Then
            ' Each header cell is replaced by a DataGridViewAutoFilterColumnHeaderCell wrapping
            ' the original, and every column gets a 10.2 pixel font.
            For Each column As DataGridViewColumn In DataGrid2.Columns

                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)

            Next
        End If
        DataGrid2.RowTemplate.Height = 19

        Cs_close(cs, Command02)

        DataGrid2.ReadOnly = True
        With DataGrid2
            ' The columns are handled by index and follow the order of the SELECT list: 0 id, 1
            ' debt, 2 supplier id, 3 name, 4 NrRate, 5 RataNr, 6 to 8 dates, 9 to 11 amounts, 12
            ' IdPagamento, 13 idtransazione, 14 and 15 descriptions. Changing the query order
            ' means changing these indices here and in Visualizza.
            For i = 1 To .Columns.Count - 1
                .Columns(i).ReadOnly = True
            Next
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
        ' The grid shows amounts to four decimals, while the text boxes use two.
        DataGrid2.Columns(9).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid2.Columns(10).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid2.Columns(11).DefaultCellStyle.Format = "#,##0.0000"
        On Error Resume Next
        ' Selection is only restored when a position was saved. An index beyond the reloaded rows
        ' raises an error that On Error Resume Next skips.
        If IsNt(PosDgv2) = True Then
            Exit Sub
        End If
        DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
        DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid2.Rows(0).Selected = False
        DataGrid2.Rows(PosDgv2).Selected = True
    End Sub
    ''' <summary>
    ''' Copies the selected grid row into the edit fields and decides how the next save treats it. A
    ''' row of another transaction becomes a split (Id_Pagamento_Old set, Id_Pagamento 0), and a row
    ''' of this transaction is edited in place. The proposed amount is then capped at the residual,
    ''' and the debt, supplier, terms, description, dates and instalment numbers are filled from the
    ''' row.
    ''' </summary>
    Private Sub Visualizza()
        If IsNt(DataGrid2.Rows.Count) = True Then Exit Sub
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) = True Then
        End If
        On Error Resume Next
        Id_Pagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(13).Value) = False Then
            ' The row's transaction is compared with the current rrcd8 row, not with
            ' C_transazione.
            If Not DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value = rrcd8.Fields("idtransazione").Value Then
                Id_Pagamento_Old = Id_Pagamento
                Id_Pagamento = 0
                AccontoPrecedente = Nothing
                ImportoPagatoPrecedente.Text = FormatNumber(AccontoPrecedente, 2)
                If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value) = False Then
                    ImportoRataPagato.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value, 2)
                End If
            Else
                ' The row already belongs to this transaction. Id_Pagamento keeps its id, so the
                ' totals leave its paid amount out and show it as unallocated while it is edited;
                ' the table keeps it until Salvataggio writes the new amount.
                Calcola_totali()
                If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value + DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ImportoPagato").Value + 0) = False Then
                    ' The grid shows the stored values, so Saldo + ImportoPagato is the full
                    ' instalment. For example, 300 + 200 proposes 500.
                    ImportoRataPagato.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value + DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ImportoPagato").Value + 0, 2)
                End If
            End If
        Else
            ' A row without a transaction id keeps Id_Pagamento from cell 0 and shows a previous
            ' amount of 0.
            AccontoPrecedente = Nothing
            ImportoPagatoPrecedente.Text = FormatNumber(AccontoPrecedente, 2)
        End If
        If IsNt(ResiduoPagato.Text) = True Then
            ResiduoPagato.Text = "0,00"
        End If
        ' This overrides the proposals made above: the row's full instalment, Saldo plus
        ' ImportoPagato, is proposed unless it exceeds the residual, in which case the residual is
        ' proposed. For example, 300 + 200 against a residual of 400 proposes 400. The text of
        ' ResiduoPagato is converted to a number for the comparison.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value + DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ImportoPagato").Value + 0) = False Then
            If DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value + DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ImportoPagato").Value + 0 > ResiduoPagato.Text Or DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value + DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ImportoPagato").Value + 0 > ResiduoPagato.Text Then
                ImportoRataPagato.Text = FormatNumber(ResiduoPagato.Text, 2)
            Else
                ImportoRataPagato.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value + DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ImportoPagato").Value + 0, 2)
            End If
        End If
        ' Id_Debito changes only when the row has a debt id, so otherwise the previous value
        ' remains.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(1).Value) = False Then
            Id_Debito = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(1).Value
        End If
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(3).Value) = False Then
            DataCombo1.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(2).Value
        End If

        ' The supplier id comes from cell 2 and is only taken when the name in cell 3 is present;
        ' the combo box ends up showing the name.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(3).Value) = False Then
            C_fornitore = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(2).Value
            DataCombo1.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(2).Value
            DataCombo1.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(3).Value
        End If
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(12).Value) = False Then
            C_Pagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(12).Value
        End If
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(15).Value) = False Then
            Descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(15).Value
        End If
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(6).Value) = False Then
            DataEmissione.Text = FormatDateTime(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(6).Value, DateFormat.ShortDate)
        End If
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(7).Value) = False Then
            DataScadenza.Text = FormatDateTime(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(7).Value, DateFormat.ShortDate)
        End If
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(5).Value) = False Then
            RataNr.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(5).Value
        End If
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(4).Value) = False Then
            NrRate.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(4).Value
        End If
        ' ImportoRata shows what is still unpaid on the selected instalment.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value) = False Then
            ImportoRata.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Saldo").Value, 2)
        End If
    End Sub
    ''' <summary>
    ''' Closes the shared record sets, empties templgg and hands control to TreatForms.Back_Form.
    ''' Errors in any of these steps are skipped.
    ''' </summary>
    Private Sub FrmFornitoriDebitiScadenzeInserimento_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Close_rrcd()
        cnn.Execute("Delete * from templgg")
        TreatForms.Back_Form()
    End Sub
    ''' <summary>
    ''' Each time the amount box gets focus, the residual is recomputed from the total and
    ''' registered text boxes.
    ''' </summary>
    Private Sub ImportoRataPagato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoRataPagato.Enter
        On Error Resume Next
        On Error Resume Next
        ResiduoPagato.Text = CDbl(TotalePagamento.Text) - CDbl(TotaleRegistrato.Text)
        ' When IsNt holds for the residual, the form moves straight on to the next transaction.
        If IsNt(ResiduoPagato.Text) = True Then
            Registra_Prossimo()
        Else
            Totale_Registrato = CDbl(TotaleRegistrato.Text) + 0
            If IsNt(ImportoRataPagato.Text) = True Then
                ' An empty amount is filled with total minus registered: 1000 - 600 proposes 400.
                ImportoRataPagato.Text = FormatNumber(Totale_Pagamento - Totale_Registrato, 2)
            End If
            If IsNt(RataNr.Text) Then
                RataNr.Text = "1"
            End If
            If IsNt(NrRate.Text) Then
                NrRate.Text = "1"
            End If
            With ImportoRataPagato
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) confirms the amount: the text goes through ControllaVirgola, is
    ''' formatted, saved, and the grid and totals are reloaded. An empty box is set to 0,00 and
    ''' nothing is saved.
    ''' </summary>
    Private Sub ImportoRataPagato_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoRataPagato.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(ImportoRataPagato.Text) = False Then
                ImportoConVirgola = ImportoRataPagato.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoRataPagato.Text = FormatNumber(ImportoConVirgola, 2)
                Salvataggio()
                On Error Resume Next
                Ridimensiona()
                Calcola_totali()
            Else
                ImportoRataPagato.Text = FormatNumber(0, 2)
            End If
            ' Moving focus to the grid and back raises ImportoRataPagato's Enter handler again,
            ' which recomputes the residual from the refreshed totals.
            DataGrid2.Focus()
            ImportoRataPagato.Focus()
            ' This is a text comparison of the two formatted amounts, so the move to the next
            ' transaction happens only when both boxes show exactly the same string.
            If TotalePagamento.Text = TotaleRegistrato.Text Then
                Registra_Prossimo()
                ImportoRataPagato.Focus()
            End If
        End If
        ' KeyAscii is never changed here, so the key passes through unchanged and Handled is only
        ' set for a character code of 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Moves rrcd8 to the next transaction. If it is not past the end, every running amount, id and
    ''' key field is cleared before Visualizza_movimento runs. Clearing matters because that method
    ''' can exit early and would otherwise leave the previous transaction's values in place. Past
    ''' the last row, templgg is emptied, the record sets are closed and the form closes.
    ''' </summary>
    Private Sub Registra_Prossimo()
        If rrcd8.EOF = False Then rrcd8.MoveNext()
        If rrcd8.EOF = False Then
            Totale_Pagamento = 0
            Totale_Registrato = 0
            Rata_Pagato = 0
            Rata_Precedente = 0
            Importo_Adesso = 0
            Importo_Residuo = 0
            C_Saldo = Nothing
            AccontoPrecedente = Nothing
            Id_Debito = 0
            Id_Pagamento_Old = 0
            Id_Pagamento = 0
            i = 0
            NumeroRigaTemp = 0
            C_fornitore = 0
            C_ProgettoRendiconto = 0
            C_Pagamento = 0
            N_riga = 0
            C_transazione = 0
            Visualizza_movimento()
            ImportoRataPagato.Focus()
        Else
            cnn.Execute("Delete * from templgg")
            Close_rrcd()
            Close()

        End If
    End Sub
    ''' <summary>
    ''' F12 sets the row template and every existing row back to a height of 19 pixels.
    ''' </summary>
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.F12
                DataGrid2.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid2.Rows
                    r.Height = 19
                Next
        End Select
    End Sub

    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")


    ''' <summary>
    ''' Sets the captions of the buttons, frame and labels from Id_LinguaClient: "EN", "ES", "PO"
    ''' and "FR" each have a branch, and any other value gets the Italian texts. A new language
    ''' needs a Case that sets the same controls.
    ''' </summary>
    Private Sub TraduciFormFrmFornitoriDebitiScadenzeInserimento()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                'English

                Command1.Text = "Reset payment"
                Command2.Text = "Automatic"
                Frame3.Text = "Payment"
                Label1.Text = "Description"
                Label10.Text = "Amount paid"
                Label11.Text = "Amount Entered"
                Label12.Text = "Payment Date"
                Label2.Text = "Date of Issue"
                Label21.Text = "Timetable Deb/Credits"
                Label3.Text = "Amount for rate"
                Label4.Text = "Residual payment"
                Label5.Text = "Due Date"
                Label6.Text = "Inst. nr."
                Label7.Text = "Previous Amount"
                Label8.Text = "Rata amount"
                Label9.Text = "Of"

            Case "ES"
                'Spanish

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
                Label8.Text = "Importe Rata"
                Label9.Text = "De"


            Case "PO"
                'Portuguese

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
                Label8.Text = "Montante Rata"
                Label9.Text = "A"

            Case "FR"
                'French  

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
                Label8.Text = "Montant rata"
                Label9.Text = "Au"

            Case Else
                'Italiano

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
                Label8.Text = "Importo Rata"
                Label9.Text = "Di"

        End Select

    End Sub

End Class
