' general declarations

Imports ADODB

Friend Class Gestione_Budget_ImmobilizziPFin
    Inherits System.Windows.Forms.Form

    Dim Passo_attuale As Double
    Dim Passi As Double
    ''' <summary>
    ''' Ridimensiona replaces this command with a new one from cs on every reload, so it carries
    ''' nothing from one call to the next.
    ''' </summary>
    Dim Command02 As New System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' Row index of the current grid row and of the first visible row, saved by
    ''' DataGrid2_DoubleClick and DataGrid2_Enter; Ridimensiona reads them after rebinding to scroll
    ''' back and reselect the same row position.
    ''' </summary>
    Dim PosDgv2, PosStart2 As Integer
    ''' <summary>
    ''' Holds the text of the last query Ridimensiona ran; this class only assigns it and never
    ''' reads it.
    ''' </summary>
    Dim StringaExportDataGrid2 As String

    ''' <summary>
    ''' valida and Val_Data are passed to Formatta_data and read back right after the call: Val_Data
    ''' as the normalized date text and valida as whether the date was accepted.
    ''' </summary>
    Dim valida As Boolean
    Dim Val_Data As String

    Dim DataComodo As Date
    Dim DataTemp1 As Date

    ''' <summary>
    ''' C_Pagamento and C_Sede hold the payment condition id and site id of the entry being edited;
    ''' SalvataggioDettagli writes both to the row.
    ''' </summary>
    Dim C_Pagamento, C_Sede, f, Vecchio_valore As Double

    ''' <summary>
    ''' C_Autonumber decides between update and insert in SalvataggioDettagli, using IsNt on it.
    ''' C_BItem is the account id; besides being saved, it filters the grid in Ridimensiona and the
    ''' per-account sum in Calcola_totali. C_Valuta is set to 1001 on load and on each clear.
    ''' </summary>
    Dim C_Autonumber, C_Valuta, C_BItem As Double
    Dim Righe_Visualizzate As Integer
    Dim Contatore As Integer
    ''' <summary>
    ''' Purchase procedure id returned by F_Procedura for the current amount; it changes only when
    ''' CalcolaTotaleBudget passes the IsNt check, so otherwise the previous value stays.
    ''' </summary>
    Dim C_Procedura As Double
    ''' <summary>
    ''' Totals of the entry being edited, set by Calcola_totali; each keeps its last value when the
    ''' input fields are not numeric.
    ''' </summary>
    Dim CalcolaTotaleEuro As Double
    Dim CalcolaTotaleProgetto As Double
    Dim CalcolaTotaleBudget As Double
    Dim CalcolaTotaleGenerale As Double
    Dim CalcolaTotaleGlobale As Decimal
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    Private Sub DCConto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCConto.Enter
        ' The account text is reloaded from the stored id, so the combo shows the name of C_BItem
        ' even after the user typed over it.
        If Not (IsNt(C_BItem)) Then
            DCConto.Text = CaricaValore("Conti", "contoreport + ' ' + nomeconto", "idconto", C_BItem)
        End If

        ' A date must be entered first: if StartDate holds fewer than 10 characters, for example
        ' an 8-character partial date, focus goes back to it; otherwise the account text is
        ' selected so typing replaces it.
        If Len(StartDate.Text) < 10 Then
            StartDate.Focus()
        Else
            With DCConto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub Command1_Click()
        Close()
    End Sub

    ''' <summary>
    ''' Picking a site stores its id and moves on to the description; the SelectedValue check stops
    ''' the handler when no bound value is selected.
    ''' </summary>
    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then Exit Sub
        C_Sede = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        If Not (IsNt(C_Sede)) Then
            DescrizioneAttività.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Selecting all text on entry lets a typed value replace the old one; the other Enter handlers
    ''' of this form do the same.
    ''' </summary>
    Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
        With DCSede
            DCSede.Select(0, Len(DCSede.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) moves on to the description only once a site id is held, so the
    ''' keyboard cannot skip the site.
    ''' </summary>
    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not (IsNt(C_Sede)) Then
                DescrizioneAttività.Focus()
            End If
        End If
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Id_Progetto is reset to 0 before closing; the close then runs the FormClosed handler.
        Id_Progetto = 0
        Close()
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Dim response As MsgBoxResult

        ' Deletion needs the AB_Cancella permission and a Yes answer; when C_Autonumber fails the
        ' IsNt check, no row is selected and nothing is deleted.
        If Not AB_Cancella Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        response = MsgBox(S_Delete(), MsgBoxStyle.Question + MsgBoxStyle.YesNo)

        If response = MsgBoxResult.Yes Then

            If Not (IsNt(C_Autonumber)) Then

                ' The row is removed directly by its IdAutonumber, without reading it first.
                EseguiSqlComm("delete from ProgettiDettaglioImmobilizzi where idautonumber = " & C_Autonumber)

                On Error Resume Next
                On Error Resume Next
                ' AzzeraDettaglio runs before Ridimensiona, so the grid is rebuilt with C_BItem
                ' already reset to 0 and with the deleted entry's fields cleared.
                AzzeraDettaglio()
                Ridimensiona()
            End If
        End If
    End Sub

    Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo4.SelectionChangeCommitted
        If DataCombo4.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DataCombo4.SelectedValue
        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)
        ' Currency id 1001 always gets rate 1, overwriting any typed rate. For other ids the typed
        ' rate is kept and shown with six decimals, e.g. 1.5 becomes 1.500000 in the client's
        ' number format; non-numeric text becomes the fallback 0,0000.
        If C_Valuta = 1001 Then
            Tasso.Text = 1
        End If
        If IsNumeric(Tasso.Text) Then
            Tasso.Text = FormatNumber(Tasso.Text, 6)
        Else
            Tasso.Text = "0,0000"
        End If
        Tasso.Focus()

    End Sub

    Private Sub DataCombo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo4.Enter
        With DataCombo4
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress
        ' Enter or Tab goes straight to the rate without reformatting it; the rate is formatted
        ' only when a currency is chosen.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Tasso.Focus()
        End If
    End Sub

    Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        ' The scroll position and row index are saved before loading the row, so the reload in
        ' Ridimensiona can restore them; errors are ignored, e.g. when the grid has no current
        ' row.
        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
        If Not (IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value)) Then 'IdAutonumber
            C_Autonumber = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value
            VisualizzaDettaglio()
            StartDate.Focus()
        End If
    End Sub

    Private Sub DataGrid2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.Enter
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        ' Entering the grid saves its position, recomputes the totals and then rebuilds the grid
        ' from the database, so it shows rows saved or deleted since the last load.
        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index

        Calcola_totali()
        On Error Resume Next
        On Error Resume Next
        Ridimensiona()
    End Sub

    Private Sub DescrizioneAttività_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrizioneAttività.Leave
        ' Leaving the description always moves to the currency, keeping the entry order date,
        ' account, site, description, currency, rate, quantity, price, payment.
        DataCombo4.Focus()
    End Sub

    Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error Resume Next

    End Sub

    Private Sub Gestione_Budget_ImmobilizziPFin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Load order: labels are translated, the four combos are filled, C_Sede and C_Valuta get
        ' defaults, the procedure combo is filled, and then the grid and totals are built. Errors
        ' are ignored throughout, so a failing step does not stop loading.
        TraduciFormGestione_Budget_ImmobilizziPFin()

        On Error Resume Next
        CaricaCB(DCSede, "Select * from elencosedi order by città", "Città", "idsede")

        On Error Resume Next
        ' The account list keeps only accounts with idmastro 3 whose idgruppi starts with B, and
        ' leaves out those whose report code ends in .0, such as 12.0; each item shows the report
        ' code and name joined by a space.
        sql = "SELECT IDconto, contoreport + ' ' + nomeconto as nomeconto FROM conti"
        sql = sql & vbCrLf & " where not contoreport like '%.0'"
        sql = sql & vbCrLf & "  and  idmastro = 3"
        sql = sql & vbCrLf & "  and  idgruppi Like 'B%'"
        sql = sql & vbCrLf & " Order by contoreport"

        CaricaCB(DCConto, sql, "NomeConto", "idconto")

        On Error Resume Next
        CaricaCB(DCPagamento, "SELECT CondizioniPagamento.IDPagamento, CondizioniPagamento.Descrizione FROM CondizioniPagamento  order by CondizioniPagamento.Descrizione", "Descrizione", "IDPagamento")

        On Error Resume Next
        ' C_Sede is set to 0 only when IsNt reports it, so a site id that is already held is kept.
        If IsNt(C_Sede) Then
            C_Sede = 0
        End If

        CaricaCB(DataCombo4, "SELECT Valute.Id, Valute.Descrizione From Valute  ORDER BY Valute.Id, Valute.Descrizione", "descrizione", "id")

        On Error Resume Next
        ' The form starts with currency 1001, the same default AzzeraDettaglio restores; the rate
        ' text is not set here.
        C_Valuta = 1001

        CaricaDcProcAcq()

        Ridimensiona()
        Calcola_totali()

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the database on every call. Other code depends on the column order of
    ''' this SELECT: the header and width settings below address columns by index 0 to 13,
    ''' DataGrid2_DoubleClick reads the id from Cells(0), and VisualizzaDettaglio reads cells by
    ''' name. Reordering or adding columns breaks all three. Valute, conti and elencosedi are inner
    ''' joins, so a row whose currency, account or site has no match does not appear. The payment
    ''' join is a left join, so a row without a payment still shows.
    ''' </summary>
    Private Sub Ridimensiona()
        ' Errors do not stop this method: a failing statement is skipped and the next one runs.
        On Error Resume Next
        sql = "SELECT A.IdAutonumber, "
        sql = sql & vbCrLf & " elencosedi.città, "
        sql = sql & vbCrLf & " A.DescrizioneAttività, "
        sql = sql & vbCrLf & " A.StartDate, "
        sql = sql & vbCrLf & " A.IdConto, "
        sql = sql & vbCrLf & " A.IdPagamento, "
        sql = sql & vbCrLf & " CondizioniPagamento.Descrizione, "
        sql = sql & vbCrLf & " A.IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " A.Tasso, "
        sql = sql & vbCrLf & " A.QuantitaBudget, "
        sql = sql & vbCrLf & " A.PrezzoBudget, "
        sql = sql & vbCrLf & " conti.contoreport, "
        sql = sql & vbCrLf & " A.IdSede AS idsede"
        sql = sql & vbCrLf & " FROM ProgettiDettaglioimmobilizzi as A left JOIN  CondizioniPagamento "
        sql = sql & vbCrLf & " ON A.IdPagamento = CondizioniPagamento.IDPagamento "
        sql = sql & vbCrLf & " INNER JOIN valute ON A.IdValuta = valute.Id "
        sql = sql & vbCrLf & " INNER JOIN conti ON A.IdConto = conti.Idconto "
        sql = sql & vbCrLf & " INNER JOIN elencosedi ON A.Idsede = elencosedi.Idsede "
        ' With an account selected, only its rows are listed; for example, C_BItem 42 appends
        ' where A.idconto = 42.
        If Not (IsNt(C_BItem)) Then
            sql = sql & vbCrLf & " where A.idconto = " & C_BItem
        End If
        ' Rows are grouped by account id, then ordered by start date.
        sql = sql & vbCrLf & " Order by a.idconto, A.StartDate"
        Apri_Cs()
        Dim dt1 As New DataTable
        ' The rows are loaded into a DataTable before Cs_close gets cs and Command02, so the grid
        ' binds to the loaded table rather than to an open reader.
        Command02 = cs.CreateCommand
        Command02.CommandText = sql

        StringaExportDataGrid2 = Command02.CommandText
        dt1.Clear()
        dt1.Load(Command02.ExecuteReader())
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim bs1 As New BindingSource(dt1, Nothing)

        ' ReadOnly is lifted while the binding and header cells are replaced and set back to True
        ' afterwards; edits go through the edit fields and SalvataggioDettagli, not through the
        ' grid.
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs1
        If DataGrid2.DataSource IsNot Nothing Then
            ' Every column gets the auto-filter header cell and a 10.2-pixel font.
            For Each column As DataGridViewColumn In DataGrid2.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        ' Rows created later use height 19, the same value DataGrid2_KeyUp restores.
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)

        DataGrid2.ReadOnly = True
        On Error Resume Next
        On Error Resume Next

        With Me.DataGrid2
            .Columns(0).HeaderText = "Id*"
            .Columns(2).HeaderText = "Descrizione Attività"
            .Columns(3).HeaderText = "Date Start"
            .Columns(4).HeaderText = "Idconto*"
            .Columns(5).HeaderText = "Idpagamento*"
            .Columns(6).HeaderText = "C.Pagamento"
            .Columns(7).HeaderText = " idValuta*"
            .Columns(8).HeaderText = " Valuta"
            .Columns(9).HeaderText = "Cambio"
            .Columns(10).HeaderText = "Quantita Budget"
            .Columns(11).HeaderText = "Prezzo Budget"
            .Columns(12).HeaderText = "B.Item"

            ' The id columns 0, 4, 5, 7 and 13 are hidden but stay in each row.
            .Columns(0).Visible = False
            .Columns(2).Width = 250
            .Columns(3).Width = 90
            .Columns(4).Visible = False
            .Columns(5).Visible = False
            .Columns(6).Width = 250
            .Columns(7).Visible = False
            .Columns(8).Width = 80
            .Columns(9).Width = 80
            .Columns(10).Width = 120
            .Columns(11).Width = 120
            .Columns(12).Width = 350
            .Columns(13).Visible = False

            .Columns(11).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End With
        ' Rate, quantity and price show two decimals with a thousands separator, e.g. 1234.5 shows
        ' as 1,234.50 under a culture that uses those separators; only the display is rounded, not
        ' the value.
        DataGrid2.Columns(9).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(10).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(11).DefaultCellStyle.Format = "#,##0.00"
        On Error Resume Next
        ' Restores the saved position: scroll back to the saved first row, clear the selection on
        ' that row and on row 0, then select the saved row. If the saved index no longer exists,
        ' for example after a delete removed the last row, the error is ignored.
        If Not (IsNt(PosDgv2)) Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True


        End If

    End Sub

    Private Sub VisualizzaDettaglio()

        ' The early exit needs C_Autonumber to be set already, which DataGrid2_DoubleClick does
        ' before calling here.
        If IsNt(C_Autonumber) Then Exit Sub

        On Error Resume Next
        C_Autonumber = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutonumber").Value
        DescrizioneAttività.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DescrizioneAttività").Value
        ' The date is normalized through Formatta_data; if it is not accepted, the raw cell text
        ' stays in StartDate.
        StartDate.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("StartDate").Value
        Val_Data = StartDate.Text
        Formatta_data(Val_Data, valida)

        If valida = True Then
            StartDate.Text = Val_Data
        End If

        ' Taking C_BItem from the row also changes the account filter of the next Ridimensiona and
        ' the per-account total in Calcola_totali.
        C_BItem = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
        C_Pagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IDPagamento").Value
        ' This text comes from the grid's description cell; when C_Pagamento is set, it is
        ' replaced below by the name read from the database.
        DCPagamento.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("descrizione").Value
        QuantitaBudget.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("QuantitaBudget").Value
        If IsNumeric(QuantitaBudget.Text) Then
            QuantitaBudget.Text = FormatNumber(QuantitaBudget.Text, 2)
        Else
            QuantitaBudget.Text = "0,00"
        End If
        PrezzoBudget.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("PrezzoBudget").Value
        If IsNumeric(PrezzoBudget.Text) Then
            PrezzoBudget.Text = FormatNumber(PrezzoBudget.Text, 2)
        Else
            PrezzoBudget.Text = "0,00"
        End If

        C_Valuta = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value

        ' The rate shows six decimals, as in DataCombo4_SelectionChangeCommitted, while quantity
        ' and price show two.
        Tasso.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Tasso").Value
        If IsNumeric(Tasso.Text) Then
            Tasso.Text = FormatNumber(Tasso.Text, 6)
        Else
            Tasso.Text = "0,0000"
        End If

        ' Combo texts are read from the database by id rather than from the grid cells.
        DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        If Not (IsNt(C_BItem)) Then
            DCConto.Text = CaricaValore("Conti", "contoreport + ' ' + nomeconto", "idconto", C_BItem)
        End If
        If Not (IsNt(C_Pagamento)) Then
            DCPagamento.Text = CaricaValore("condizionipagamento", "Descrizione", "Idpagamento", C_Pagamento)
        End If
        C_Sede = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsede").Value
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        ' Recomputing the totals for the loaded row also refreshes the suggested purchase
        ' procedure.
        Calcola_totali()


    End Sub

    Private Sub Gestione_Budget_ImmobilizziPFin_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Calcola_Immobilizzi_Da_File runs before Back_Form, and errors in either are ignored so
        ' the form still finishes closing.
        On Error Resume Next
        Calcola_Immobilizzi_Da_File()

        Back_Form()

    End Sub

    ''' <summary>
    ''' Produces three results. The first is the per-account total from the database, where each row
    ''' adds quantity*price*rate. The second is the overall total, where each row adds
    ''' quantity*price*rate. The third is the totals of the entry being edited. Example for the
    ''' entry: quantity 4, price 250 and rate 1.1 give TotaleBudget 1000.00 and TotaleEuro 1100.00.
    ''' The same row adds 1100.00 to the per-account figure.
    ''' </summary>
    Private Sub Calcola_totali()

        ' With an account selected, the sum covers only that account's rows; without one, the
        ' per-account total shows 0,00. SUM over no rows returns null, which also shows 0,00.
        If Not (IsNt(C_BItem)) Then
            TblInput = "SELECT sum(B.QuantitaBudget*B.PrezzoBudget*B.Tasso) AS SommaDiExpenses_1_1 FROM progettidettaglioimmobilizzi as B where idconto = " & C_BItem

            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not IsNt(rrcd0.Fields(0).Value) Then
                s_budgetItem.Text = FormatNumber(rrcd0.Fields(0).Value, 2)
            Else
                s_budgetItem.Text = "0,00"
            End If
            ' rrcd0 is closed before the second query reopens it, because an ADO recordset that is
            ' still open cannot be opened again.
            rrcd0.Close()
        Else
            s_budgetItem.Text = "0,00"
        End If

        ' This sum has no filter, so it covers every row of the table regardless of account or
        ' site.
        TblInput = "SELECT sum(B.QuantitaBudget*B.PrezzoBudget*B.Tasso) AS SommaDiExpenses_1_1 FROM progettidettaglioimmobilizzi as B "

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not IsNt(rrcd0.Fields(0).Value) Then
            s_budgetapproved.Text = FormatNumber(rrcd0.Fields(0).Value, 2)
        Else
            s_budgetapproved.Text = "0,00"
        End If
        Close_rrcd()

        ' The entry total uses the text fields, not stored values. For example, price 0.333 and
        ' quantity 3 give 0.999, rounded to 1.00, and with rate 1.5 the euro total is 1.50.
        If IsNumeric(PrezzoBudget.Text) And IsNumeric(QuantitaBudget.Text) Then
            CalcolaTotaleBudget = Math.Round(PrezzoBudget.Text * QuantitaBudget.Text, 2)
        End If
        If IsNumeric(PrezzoBudget.Text) And IsNumeric(QuantitaBudget.Text) And IsNumeric(Tasso.Text) Then
            CalcolaTotaleEuro = Math.Round(CalcolaTotaleBudget * Tasso.Text, 2)
        End If

        ' The procedure is chosen from CalcolaTotaleBudget, the amount before the rate is applied,
        ' passed as Euro with the entry date, or with today when StartDate fails the IsNt check.
        If Not (IsNt(CalcolaTotaleBudget)) Then
            If Not (IsNt(StartDate.Text)) Then
                C_Procedura = F_Procedura(CalcolaTotaleBudget, "Euro", StartDate.Text, 1, "ONG")
            Else
                C_Procedura = F_Procedura(CalcolaTotaleBudget, "Euro", Today, 1, "ONG")
            End If
        End If

        ' When no procedure id comes back, the combo shows a message saying that the value,
        ' currency or date parameters are wrong, or that the amount is not subject to a procedure.
        If Not (IsNt(C_Procedura)) Then
            DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
        Else
            DcProcAcq.Text = "Parametri valore, Valuta o data errati" & vbCrLf & "OPPURE " & vbCrLf & "importo non soggetto a procedura"
        End If


    End Sub


    ''' <summary>
    ''' Clears ids and amounts for the next entry. StartDate and the site are left as they are, so
    ''' consecutive entries reuse them. The currency returns to 1001 with rate 1.
    ''' </summary>
    Private Sub AzzeraDettaglio()

        ' The ids are reset together with the edit fields, so no id from the previous entry is
        ' carried into the next save.
        C_Autonumber = 0
        C_BItem = 0
        C_Pagamento = 0
        C_Valuta = 1001
        DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        Tasso.Text = FormatNumber(1, 6)
        QuantitaBudget.Text = 0
        PrezzoBudget.Text = 0
        ' Only the displayed totals are cleared; CalcolaTotaleBudget and CalcolaTotaleEuro keep
        ' their values until Calcola_totali runs again.
        ToaleEuro.Text = 0
        TotaleBudget.Text = 0

        DescrizioneAttività.Text = ""
        DCConto.Text = ""
        DCPagamento.Text = ""
        DataCombo4.TabIndex = 0

    End Sub

    Private Sub PrezzoBudget_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PrezzoBudget.Enter
        With PrezzoBudget
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub PrezzoBudget_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles PrezzoBudget.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab formats the price to two decimals. If price, quantity and rate are all
        ' numeric, it recomputes and shows the totals and moves to the payment combo, the last
        ' step before saving; otherwise focus goes back to the quantity.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(PrezzoBudget.Text) Then
                PrezzoBudget.Text = FormatNumber(PrezzoBudget.Text, 2)
            Else
                PrezzoBudget.Text = "0,00"
            End If

            If IsNumeric(PrezzoBudget.Text) And IsNumeric(QuantitaBudget.Text) And IsNumeric(Tasso.Text) Then
                Calcola_totali()
                TotaleBudget.Text = FormatNumber(CalcolaTotaleBudget, 2)
                ToaleEuro.Text = FormatNumber(CalcolaTotaleEuro, 2)
                DCPagamento.Focus()
            Else
                QuantitaBudget.Focus()

            End If
        Else

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub SalvataggioDettagli()

        ' A missing payment is taken from Id_PagamentoAzienda before the required fields are
        ' checked.
        If IsNt(C_Pagamento) Then
            C_Pagamento = Id_PagamentoAzienda()
        End If

        ' If any id or field is still missing, nothing is saved and no message is shown, so the
        ' entry stays on screen as typed.
        If IsNt(C_BItem) Or IsNt(C_Pagamento) Or IsNt(C_Sede) Or IsNt(C_Valuta) Or IsNt(DescrizioneAttività.Text) Or IsNt(QuantitaBudget.Text) Or IsNt(PrezzoBudget.Text) Or IsNt(Tasso.Text) Or IsNt(StartDate.Text) Then
        Else

            ' The description is cut to its first 255 characters; a 300-character text keeps
            ' characters 1 to 255.
            If Len(DescrizioneAttività.Text) > 255 Then DescrizioneAttività.Text = Mid(DescrizioneAttività.Text, 1, 255)

            ' With an id, only that row is opened and MoveFirst positions on it; without one, the
            ' whole table is opened so that AddNew can append a row.
            If Not (IsNt(C_Autonumber)) = True Then
                TblOutput = "select * from ProgettiDettaglioimmobilizzi  where idautonumber =" & C_Autonumber
            Else
                TblOutput = "select * from ProgettiDettaglioimmobilizzi"

            End If
            rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not (IsNt(C_Autonumber)) = True Then
                rrcd1.MoveFirst()
            Else
                rrcd1.AddNew()
            End If

            ' Every row saved here gets the same fixed idProposta value.
            rrcd1.Fields("idProposta").Value = 10000001
            rrcd1.Fields("DescrizioneAttività").Value = DescrizioneAttività.Text
            rrcd1.Fields("idconto").Value = C_BItem
            rrcd1.Fields("IDPagamento").Value = C_Pagamento
            rrcd1.Fields("IdValuta").Value = C_Valuta
            rrcd1.Fields("idsede").Value = C_Sede
            ' Rate, quantity and price are assigned as text and are converted to the field types
            ' when Update writes the row.
            rrcd1.Fields("Tasso").Value = Tasso.Text
            rrcd1.Fields("QuantitaBudget").Value = QuantitaBudget.Text
            rrcd1.Fields("PrezzoBudget").Value = PrezzoBudget.Text
            If Not (IsNt(StartDate.Text) = True) Then
                rrcd1.Fields("StartDate").Value = StartDate.Text
            End If

            rrcd1.Update()
            Close_rrcd()

            On Error Resume Next
            ' The grid is rebuilt before AzzeraDettaglio, so the reload still uses the saved
            ' entry's account as its filter; the fields are then cleared, the totals recomputed,
            ' and focus returns to the date for the next entry.
            Ridimensiona()
            AzzeraDettaglio()
            Calcola_totali()
            StartDate.Focus()

        End If
    End Sub

    Private Sub QuantitaBudget_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuantitaBudget.Enter
        With QuantitaBudget
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub QuantitaBudget_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuantitaBudget.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab formats the quantity to two decimals, turning non-numeric text into 0,00,
        ' and moves to the price.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(QuantitaBudget.Text) Then
                QuantitaBudget.Text = FormatNumber(QuantitaBudget.Text, 2)
            Else
                QuantitaBudget.Text = "0,00"
            End If

            PrezzoBudget.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DCConto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCConto.KeyPress
        ' Enter or Tab reloads the grid with the current C_BItem filter and moves on to the site;
        ' typed text alone does not change C_BItem.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Ridimensiona()
            DCSede.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Choosing an account stores its id and at once reloads the grid filtered to that account.
    ''' </summary>
    Private Sub DCConto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCConto.SelectionChangeCommitted
        If DCConto.SelectedValue Is Nothing Then Exit Sub

        C_BItem = DCConto.SelectedValue
        DCConto.Text = DCConto.GetItemText(DCConto.SelectedItem)
        Ridimensiona()
        DCSede.Focus()
    End Sub

    Private Sub DCPagamento_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCPagamento.SelectionChangeCommitted
        If DCPagamento.SelectedValue Is Nothing Then Exit Sub
        C_Pagamento = DCPagamento.SelectedValue
        DCPagamento.Text = DCPagamento.GetItemText(DCPagamento.SelectedItem)
        ' Choosing a payment saves the entry immediately.
        SalvataggioDettagli()
    End Sub

    Private Sub DCPagamento_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCPagamento.KeyPress

        ' Enter or Tab saves only when C_Pagamento already holds a payment id.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not (IsNt(C_Pagamento)) Then
                SalvataggioDettagli()
            End If
        End If
    End Sub

    Private Sub StartDate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StartDate.Enter
        With StartDate
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub StartDate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles StartDate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab checks the date through Formatta_data. An invalid date is selected again
        ' for retyping; a valid one is replaced by its normalized text, and focus moves to the
        ' account.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Val_Data = StartDate.Text
            Formatta_data(Val_Data, valida)
            If valida = False Then
                With StartDate
                    .Select(0, Len(.Text))
                End With
                StartDate.Focus()
            Else
                StartDate.Text = Val_Data
                DCConto.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Tasso_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Tasso.Enter
        With Tasso
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Tasso_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Tasso.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab only moves to the quantity; the rate is formatted when a currency is chosen
        ' and checked for being numeric in PrezzoBudget_KeyPress.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            QuantitaBudget.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub CaricaDcProcAcq()

        ' Fills the purchase procedure combo sorted by description, then shows the name for
        ' C_Procedura, which is set to 0 when IsNt reports it.
        If IsNt(C_Procedura) Then C_Procedura = 0

        sql = "SELECT  "
        sql = sql & vbCrLf & " ID, "
        sql = sql & vbCrLf & " Descrizione "
        sql = sql & vbCrLf & " From CespitiProceduraAcquisti "
        sql = sql & vbCrLf & " ORDER BY Descrizione"

        CaricaCB(DcProcAcq, sql, "Descrizione", "ID")
        On Error Resume Next
        If Not (IsNt(C_Procedura)) Then
            DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
        Else
            DcProcAcq.Text = "Parametri valore, Valuta o data errati"
        End If

    End Sub

    ''' <summary>
    ''' F12 puts the height of the rows shown, and of rows created later, back to 19.
    ''' </summary>
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        End If

    End Sub

    Private Sub TraduciFormGestione_Budget_ImmobilizziPFin()
        ' Captions are chosen by Id_LinguaClient; any code other than EN, ES, PO and FR uses the
        ' Case Else branch, and errors are ignored so a failing assignment does not stop the rest.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Frame1.Text = "Global Budget"
                Frame2.Text = "Assets"
                Frame3.Text = "Global Budget per Item"
                Label10.Text = "Total"
                Label14.Text = "Exchange Rate"
                Label15.Text = "Payment"
                Label17.Text = "Currency"
                Label18.Text = "Total in €"
                Label2.Text = "Total amount"
                Label20.Text = "Quantity"
                Label23.Text = "Budget Item"
                Label25.Text = "Budget for Assets"
                Label26.Text = "Date"
                Label3.Text = "Description"
                Label4.Text = "Where"
                Label5.Text = "Purchase procedures"
                Label6.Text = "Total"
                Label9.Text = "Unit Price"
            Case "ES"
                Frame1.Text = "Orçamento Global"
                Frame2.Text = "Ativos"
                Frame3.Text = "Presupuesto global por artículo"
                Label10.Text = "Total"
                Label14.Text = "T. de cambio"
                Label15.Text = "Pagamento"
                Label17.Text = "Moeda"
                Label18.Text = "Total en €"
                Label2.Text = "Montante total"
                Label20.Text = "Cantidad"
                Label23.Text = "Itens de orçamento"
                Label25.Text = "Presupuesto de Activos"
                Label26.Text = "Fecha"
                Label3.Text = "Descripción"
                Label4.Text = "Onde"
                Label5.Text = "Procedimientos de compra"
                Label6.Text = "Total"
                Label9.Text = "Precio unitario"
            Case "PO"
                Frame1.Text = "Presupuesto global"
                Frame2.Text = "Activos"
                Frame3.Text = "Orçamento Global por Item"
                Label10.Text = "Total"
                Label14.Text = "Taxa de câmbio"
                Label15.Text = "Pago"
                Label17.Text = "Divisa"
                Label18.Text = "Total em €"
                Label2.Text = "Cantidad total"
                Label20.Text = "Quantidade"
                Label23.Text = "Artículos presupuestarios"
                Label25.Text = "Orçamento para Ativos"
                Label26.Text = "Data"
                Label3.Text = "Descrição"
                Label4.Text = "Dónde"
                Label5.Text = "Procedim. de Compra"
                Label6.Text = "Total"
                Label9.Text = "Preço unitário"
            Case "FR"
                Frame1.Text = "Budget global"
                Frame2.Text = "Actifs"
                Frame3.Text = "Budget global par article"
                Label10.Text = "Total"
                Label14.Text = "Taux de change"
                Label15.Text = "Paiement"
                Label17.Text = "Devise"
                Label18.Text = "Total in €"
                Label2.Text = "Montant total"
                Label20.Text = "Quantité"
                Label23.Text = "Postes budgétaires"
                Label25.Text = "Budget pour les actifs"
                Label26.Text = "Date"
                Label3.Text = "Description"
                Label4.Text = "Où"
                Label5.Text = "Procédures d'achat"
                Label6.Text = "Total"
                Label9.Text = "Prix ​​unitaire"
            Case Else
                Frame1.Text = "Global Budget"
                Frame2.Text = "Immobilizzaz."
                Frame3.Text = "Global Budget"
                Label10.Text = "Total"
                Label14.Text = "Tasso di Cambio"
                Label15.Text = "Pagamento"
                Label17.Text = "Valuta"
                Label18.Text = "Totale in €"
                Label2.Text = "Total Importo"
                Label20.Text = "Quantità"
                Label23.Text = "Budget Item"
                Label25.Text = "Budget for Assets"
                Label26.Text = "Data"
                Label3.Text = "Description"
                Label4.Text = "Dove"
                Label5.Text = "Proc.Acquisto"
                Label6.Text = "Total"
                Label9.Text = "Prezzo Un."
        End Select

    End Sub

End Class
