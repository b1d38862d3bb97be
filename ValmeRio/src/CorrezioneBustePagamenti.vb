' Amends the payments recorded against an existing pay slip (busta). On load it reads the slip
' header, its detail row and its payments, and it closes itself when no slip id is set or
' ControllaDate rejects the slip and report dates. The user either double-clicks a payment in the
' grid, which fills the edit fields through Visualizza_Pagamento, or enters a new one by pressing
' Enter through account, description, currency, amount and date. Command1 then writes a two-row
' ledger entry in PartitaDoppia, saves the matching busteTestaPagamento row, recomputes the total
' and reloads the grid. Fields such as C_contoCp, C_ValutaPagamento, Id_Pagamento and
' Sede_Passaggio_Pagamento carry the selection between these steps.
Imports ADODB
Friend Class CorrezioneBustePagamenti
    Inherits System.Windows.Forms.Form
    Dim I_progetto As Double
    ''' <summary>
    ''' Used only by Ridimensiona, which recreates it from cs on every call and disposes it once the
    ''' reader is loaded.
    ''' </summary>
    Dim Command02 As New SqlClient.SqlCommand
    ''' <summary>
    ''' Index of the grid row last loaded by Visualizza_Pagamento; it is set to 0 before the current
    ''' row is read.
    ''' </summary>
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    ''' <summary>
    ''' Holds the SQL text of the last grid load done in Ridimensiona.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' Payee contact id. Visualizza sets it from the slip header and DataCombo1 sets it on
    ''' selection. It is written as idContatto on the second ledger row and is the source of that
    ''' row's badge.
    ''' </summary>
    Private C_Contatto As Double
    ''' <summary>
    ''' The contact's account, as returned by IdContoRiLeggi; it is the counter-account of the
    ''' second PartitaDoppia row in RegistraPagamento.
    ''' </summary>
    Dim C_Conto As Integer
    ''' <summary>
    ''' Payment account, picked in DCBItem or taken from the grid row. It is used for the first
    ''' ledger row and as idconto of the busteTestaPagamento row.
    ''' </summary>
    Dim C_contoCp As Double
    Dim c_conto1 As Integer
    Dim Cd_conto As Double
    ''' <summary>
    ''' Id of the busteTestaPagamento row being edited. When IsNt holds for it,
    ''' AggiornaTabellaPagamento inserts a new row instead. Azzera sets it to 0 after each save.
    ''' </summary>
    Dim Id_Pagamento As Integer
    ''' <summary>
    ''' Starts at 100 on load and is replaced by the detail row's percentage when that value is
    ''' present.
    ''' </summary>
    Dim percentualeprogetto As Double
    Dim C_IdGruppoC As Double
    Private C_Valuta As Double
    Dim C_spese As Double
    ''' <summary>
    ''' Currency of the payment being entered. Ids above 1001 put the amount in the importo columns;
    ''' other ids put it in the euro columns.
    ''' </summary>
    Dim C_ValutaPagamento As Double
    Dim C_Irpef As Integer
    Dim TipoAnagrafica As Integer
    Dim Cd_Progetto As Double
    Dim Cd_descrizione As String
    Dim Id_busta_dettaglio As Double
    Dim Stringa As String
    ''' <summary>
    ''' Shared by every query builder in the form. Each builder overwrites it, so a call made
    ''' between building a query and opening it replaces the text that gets opened.
    ''' </summary>
    Dim sql As String
    Dim ImportoConVirgola As String
    Dim TempProgetto As Integer
    Dim TipoCollaboratore As Double
    ''' <summary>
    ''' Site that owns the ledger transaction. It is taken from the grid row's idsede cell (the
    ''' header's idsedelocale), or set to Id_SedeGlobale when a new transaction number is generated.
    ''' Together with the number it selects the PartitaDoppia rows to delete and rewrite.
    ''' </summary>
    Dim Sede_Passaggio_Pagamento As Double
    ''' <summary>
    ''' Set by Command1 when an amount is entered without a currency; reset on load and by Azzera.
    ''' </summary>
    Dim Errore_Dati As Boolean
    Dim collaboratore As String
    ''' <summary>
    ''' Administrative site; falls back to the competence site when the slip header has none.
    ''' </summary>
    Dim C_SedeAmm As Double
    Dim Descrizione_Busta As String

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    Private Sub Acconti_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Acconti.Enter
        ' Selects the whole amount on entry, so typing replaces it.
        With Acconti
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub Combo1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Combo1.Click
        ' Clicking the debit/credit list moves straight on to the slip date.
        Databusta.Focus()
    End Sub
    Private Sub Combo1_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) moves on to the slip date; every key still passes through unchanged.
        If KeyAscii = 13 Then
            Databusta.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DCBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem.SelectionChangeCommitted
        ' Returns when nothing is selected, so C_contoCp keeps its previous account.
        If DCBItem.SelectedValue Is Nothing Then : Return : End If
        C_contoCp = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        ' Focus stays on the account list until IsNt no longer holds for the chosen id.
        If IsNt(C_contoCp) Then
            DCBItem.Focus()
        Else
            Me.DescrizionePagamento.Focus()
        End If
    End Sub
    Private Sub DCBItem_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        ' Enter (13) or Tab (9) advances to the description, but only once an account is stored.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_contoCp) Then
                Me.DescrizionePagamento.Focus()
            End If
        End If
    End Sub

    Private Sub DCBItem_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCBItem.Enter
        ' Re-displays the stored account as name plus report code, so the text matches C_contoCp
        ' even after the user has typed over it.
        If IsNt(C_contoCp) = True Then C_contoCp = 0
        Me.DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp)
        With DCBItem
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub Acconti_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Acconti.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            ' Numeric input goes through ControllaVirgola and is then formatted to two decimals.
            ' Anything else becomes 0 with two decimals, so the field holds a two-decimal figure
            ' before focus moves to the payment date.
            If IsNumeric(Acconti.Text) Then
                ImportoConVirgola = Acconti.Text
                ControllaVirgola(ImportoConVirgola)
                Acconti.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Acconti.Text = FormatNumber(0, 2)
            End If

            DataPagamento.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        ' An empty amount saves nothing.
        If IsNt(Acconti.Text) Then
            Exit Sub
        End If
        ' Past the check above the amount is present, so this branch is taken only when no
        ' currency is chosen. In that case it flags Errore_Dati and writes nothing.
        If Not IsNt(Acconti.Text) And IsNt(C_ValutaPagamento) Then
            Errore_Dati = True
        Else
            ' Order matters. RegistraPagamento may place a new number in N_Pagamento, which
            ' AggiornaTabellaPagamento needs (it exits on an empty number) and stores on a new
            ' header row. Totale_busta then sums the saved rows, Azzera clears the inputs and
            ' Id_Pagamento, and Ridimensiona reloads the grid.
            RegistraPagamento()
            AggiornaTabellaPagamento()
            Totale_busta()
            On Error Resume Next
            On Error Resume Next
            Azzera()

            Ridimensiona()
        End If
    End Sub

    Private Sub Command7_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command7.Click
        ' Releases the shared recordsets before the form closes.
        Close_rrcd()
        Me.Close()
    End Sub

    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        ' Returns when nothing is selected, keeping the previous contact.
        If DataCombo1.SelectedValue Is Nothing Then : Return : End If
        C_Contatto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        ' Resolves the contact's two accounts through IdContoRiLeggi and IdContoRiLeggi_1 and
        ' unlocks the frames. Focus ends on the slip date because that Focus call comes last.
        If Not IsNt(C_Contatto) Then
            Variabile_passaggio = C_Contatto
            C_Conto = IdContoRiLeggi(Variabile_passaggio)
            c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
            Frame1.Enabled = True
            Frame2.Enabled = True
            Frame3.Enabled = True
            Combo1.Visible = True
            Combo1.Enabled = True
            Combo1.Focus()
            Databusta.Enabled = True
            Databusta.Focus()
        End If

    End Sub

    Private Sub DataCombo1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
        ' F3 without Shift clears Id_Fornitore and opens the anagrafica form. This form is hidden
        ' rather than closed, so its state survives.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = False Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Id_Fornitore = 0
            LoadForm("anagrafica", True)
            Me.Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Private Sub DataCombo1_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo1.Enter
        DataCombo1.SelectionStart = 0
        DataCombo1.SelectionLength = Len(DataCombo1.Text)
    End Sub
    Private Sub DataCombo1_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        If Asc(e.KeyChar) = 13 Then
            ' Enter repeats the unlocking done on a committed selection, using the contact already
            ' stored in C_Contatto.
            If Not IsNt(C_Contatto) Then
                Variabile_passaggio = C_Contatto
                C_Conto = IdContoRiLeggi(Variabile_passaggio)
                c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
                Frame1.Enabled = True
                Frame2.Enabled = True
                Frame3.Enabled = True
                Combo1.Visible = True
                Combo1.Enabled = True
                Combo1.Focus()
                Databusta.Enabled = True

                Databusta.Focus()

            End If
        End If
    End Sub
    Private Sub DataCombo3_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo3.Enter

        ' Without a project no currency can be chosen, so focus is sent back to the project field.
        If IsNt(Cd_Progetto) = True Then
            Combo2.Focus()
        Else
            If Not IsNt(C_SedeCompetenza) Then
                Me.ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            End If

            ' Both currency lists are reloaded for the competence site. Their texts are then set
            ' again from the stored ids C_ValutaPagamento and C_Valuta.
            CaricaCB(DataCombo3, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")


            CaricaCB(DataCombo4, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")

            Me.DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_ValutaPagamento)

            Me.DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            With DataCombo3
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If
    End Sub
    Private Sub DataCombo3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
        ' Returns when nothing is selected, so the stored currency is kept.
        If DataCombo3.SelectedValue Is Nothing Then : Return : End If
        C_ValutaPagamento = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)

        ' The amount field is enabled only after a currency is chosen; Command1 refuses to save
        ' without one.
        If Not IsNt(C_ValutaPagamento) Then
            Acconti.Enabled = True
            Acconti.Focus()
        Else
            DataCombo3.Focus()

        End If

    End Sub
    Private Sub DataCombo3_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        If Asc(e.KeyChar) = 13 Then
            ' Enter advances to the amount only when a currency is stored; otherwise focus stays
            ' on the list.
            If Not IsNt(C_ValutaPagamento) Then
                Acconti.Enabled = True
                Acconti.Focus()

            Else
                DataCombo3.Focus()
            End If
        End If
    End Sub
    Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles DataGrid2.DoubleClick
        ' Loads the grid's current payment into the edit fields, so the next save edits that row.
        Visualizza_Pagamento()

    End Sub

    Private Sub Datareport_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataReport.Enter
        ' An empty report date defaults to the slip date.
        If IsNt(Me.DataReport.Text) Then Me.DataReport.Text = Me.Databusta.Text
        With DataReport
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub Datareport_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReport.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim DataValida As Boolean

        If KeyAscii = 13 Or KeyAscii = 9 Then
            Dim TestoData As String = Me.DataReport.Text
            ' Formatta_data is relied on to reformat TestoData and set DataValida. When the date
            ' is invalid, the text is reselected and focus stays on the field.
            Formatta_data(TestoData, DataValida)
            If Not DataValida Then
                With DataReport
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With

                Me.DataReport.Focus()
            Else
                Me.DataReport.Text = TestoData
                ' A valid report date shows the three frames, clears the amount and payment date
                ' for a fresh entry, and moves to the project.
                Me.Frame1.Visible = True
                Me.Frame2.Visible = True
                Me.Frame3.Visible = True
                Prepara_inserimento()
                Me.Combo2.Focus()
            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DescrizionePagamento_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DescrizionePagamento.Enter
        With DescrizionePagamento
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub DescrizionePagamento_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescrizionePagamento.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Enter or Tab moves on to the payment currency.
            DataCombo3.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Public Sub Ridimensiona()

        ' From here on, any statement that fails is skipped and execution continues with the next
        ' one.
        On Error Resume Next
        sql = "SELECT "
        sql += vbCrLf + " T.DataReport,"
        sql += vbCrLf + " T.Datapagamento, "
        sql += vbCrLf + " V.descrizione,"
        sql += vbCrLf + " T.ImportoPrelievi,"
        sql += vbCrLf + " T.EuroPrelievi,"
        sql += vbCrLf + " T.Description,"
        sql += vbCrLf + " C.NomeConto, "
        sql += vbCrLf + " T.IdValuta,"
        sql += vbCrLf + " T.IDConto,"
        sql += vbCrLf + " T.NumeroTransazione, "
        ' Aliased to idsede. Visualizza_Pagamento reads this cell into Sede_Passaggio_Pagamento,
        ' the site that keys the ledger rows.
        sql += vbCrLf + " T.idsedelocale as idsede, "
        sql += vbCrLf + " T.idsedeamm, "

        sql += vbCrLf + " T.id "
        sql += vbCrLf + " FROM "
        sql += vbCrLf + " ((busteTestaPagamento AS T "
        sql += vbCrLf + " LEFT JOIN "
        sql += vbCrLf + " Conti AS C ON T.IDConto = C.IdConto)"
        sql += vbCrLf + ") "

        sql += vbCrLf + " left JOIN "
        sql += vbCrLf + " valute AS V ON T.IDValuta = V.Id"

        ' Lists every payment of the current slip. When IsNt does not hold for Id_BustaPagamento,
        ' only that one payment row is shown.
        sql += vbCrLf + " where T.idbusta=" & Id_Busta
        If Not IsNt(Id_BustaPagamento) Then
            sql += vbCrLf + " and T.id= " & Id_BustaPagamento
        End If
        sql += vbCrLf + " order by"
        sql += vbCrLf + " T.DataReport,"
        sql += vbCrLf + " T.Datapagamento, "
        sql += vbCrLf + " V.descrizione,"
        sql += vbCrLf + " T.ImportoPrelievi,"
        sql += vbCrLf + " T.EuroPrelievi,"
        sql += vbCrLf + " T.Description,"
        sql += vbCrLf + " C.NomeConto, "
        sql += vbCrLf + " T.Ref_Nr,"
        sql += vbCrLf + " T.IDConto,"
        sql += vbCrLf + " T.id"

        Apri_Cs()
        Dim lista As New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        StringaExportDataGrid2 = Command02.CommandText
        lista.Clear()
        ' DataTable.Load reads all rows before returning, so Cs_close can close the connection
        ' further down while the grid stays bound to the table.
        lista.Load(Command02.ExecuteReader())
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim bs As New BindingSource(lista, Nothing)

        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs
        If DataGrid2.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Each header is wrapped in an auto-filter header cell, so columns can be filtered
                ' from the grid.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next

        End If
        ' Rows are 19 pixels high, the same height the F12 key restores in DataGrid2_KeyUp.
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)
        DataGrid2.ReadOnly = True


        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next i
        ' Column indexes follow the SELECT order: 0 DataReport, 1 Datapagamento, 2 currency name,
        ' 3 ImportoPrelievi, 4 EuroPrelievi, 5 Description, 6 NomeConto. Columns 7 to 12 hold ids
        ' that stay hidden but are read by name in Visualizza_Pagamento. Reordering the select
        ' list changes which column each setting below applies to.
        With DataGrid2
            .Columns(0).Width = 70
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(1).Width = 70
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(2).Width = 50
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(2).HeaderText = "Valuta"
            .Columns(3).Width = 80
            .Columns(3).HeaderText = "Importo"
            .Columns(4).Width = 80
            .Columns(4).HeaderText = "  €"
            .Columns(5).Width = 200
            .Columns(6).Width = 200
            .Columns(7).Visible = False
            .Columns(8).Visible = False
            .Columns(9).Visible = False
            .Columns(10).Visible = False
            .Columns(11).Visible = False
            .Columns(12).Visible = False
            .Columns(4).DefaultCellStyle.Format = "#,##0.00"
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(3).DefaultCellStyle.Format = "#,##0.00"
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End With
    End Sub

    Private Sub CorrezioneBustePagamenti_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        ' Labels are translated first, then the account list is loaded. CaricaConti returns at
        ' once while Cd_Progetto is still empty, which is why it runs again below once the project
        ' is known.
        TraduciFormCorrezioneBustePagamenti()
        Errore_Dati = False

        percentualeprogetto = 100

        CaricaConti()
        ' Only contacts with IdTipoAnagrafica 7 or 5 are offered, ordered by name and type.
        CaricaCB(DataCombo1, "SELECT  IdContatto, NomeSocietà, IdTipoAnagrafica From contatti Where (((IdTipoAnagrafica) = 7) or ((IdTipoAnagrafica) = 5) ) ORDER BY NomeSocietà, IdTipoAnagrafica", "nomesocietà", "idcontatto")
        On Error Resume Next

        percentualeprogetto = 100

        ' Default sign until Visualizza reads Debito_Credito from the slip header.
        Combo1.Text = "Debito"
        If Not IsNt(Id_Busta) Then
            sql = "SELECT "
            sql += vbCrLf + " T.idbusta, "
            sql += vbCrLf + " T.IdProgetto,"
            sql += vbCrLf + " P.titolobreve,"
            sql += vbCrLf + " T.IDConto, "
            sql += vbCrLf + " C.NomeConto, "
            sql += vbCrLf + " T.PercentualeProgetto,"
            sql += vbCrLf + " T.importoDepositi,"
            sql += vbCrLf + " T.EuroDepositi,"
            sql += vbCrLf + " T.Description,"
            sql += vbCrLf + " T.Ref_Nr,"
            sql += vbCrLf + " T.IDConto1,"
            sql += vbCrLf + " gruppicoge.IDGruppo, "
            sql += vbCrLf + " gruppicoge.BudgetItem,"
            sql += vbCrLf + " gruppicoge.Dettagli, "
            sql += vbCrLf + " T.id, "
            sql += vbCrLf + " P.id as idprog"
            sql += vbCrLf + " FROM "
            sql += vbCrLf + " ((bustedettaglio AS T "
            sql += vbCrLf + " LEFT JOIN "
            sql += vbCrLf + " Conti AS C ON T.IDConto = C.IdConto)"
            sql += vbCrLf + " LEFT JOIN "
            sql += vbCrLf + " Progetti AS P ON T.IdProgetto = P.ID) "
            sql += vbCrLf + " left JOIN "
            sql += vbCrLf + " gruppicoge   ON C.idGruppoCoge = gruppicoge.IDGruppo "
            sql += vbCrLf + " where T.idbusta=" & Id_Busta
            ' Fills the payment grid before the slip header and detail are read.
            Ridimensiona()

            With rrcd30
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                On Error Resume Next
                If Not .EOF Then
                    .MoveFirst()
                    On Error Resume Next
                    ' Walks every row, so Cd_Progetto and Combo2 end up with the values of the
                    ' last row read.
                    While Not .EOF


                        Cd_Progetto = .Fields("idprogetto").Value
                        Combo2.Text = .Fields("titolobreve").Value
                        .MoveNext()
                    End While
                End If
                .Close()
            End With

            ' Now that Cd_Progetto may be set, the account list is loaded again.
            CaricaConti()
            Frame1.Visible = True
            Frame2.Visible = True
            Frame3.Visible = True
            ' Order matters. Visualizza reads the header (contact, sites, currency, project),
            ' Visualizza_dettaglio reads the detail row, and Visualizza_Pagamento loads the grid's
            ' current payment. The currency lists that follow depend on C_SedeCompetenza, which
            ' the header sets.
            Visualizza()
            Visualizza_dettaglio()
            Visualizza_Pagamento()

            CaricaCB(DataCombo3, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
            CaricaCB(DataCombo4, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
            Totale_busta()

        End If
        On Error Resume Next
        On Error Resume Next
        ' The debit/credit sign comes from the slip and cannot be changed here.
        Combo1.Enabled = False

        Errore_Dati = False
        On Error Resume Next
        On Error Resume Next
        ' The form works only on an existing slip; with no Id_Busta it closes itself.
        If IsNt(Id_Busta) Then
            Me.Close()
        Else
            If Not IsNt(Id_Busta) Then
                ' Both dates are read back from the text boxes filled by Visualizza. ControllaDate
                ' checks them against the project and the payment site; a rejection shows
                ' S_WrongDate and closes the form.
                Dim dataBustax As Date = CType(Databusta.Text, Date)
                Dim datareportx As Date = CType(DataReport.Text, Date)

                If Not ControllaDate(dataBustax, datareportx, Cd_Progetto, Sede_Passaggio_Pagamento) Then
                    MsgBox(S_WrongDate)
                    Me.Close()
                End If
            End If
        End If

    End Sub

    Private Sub CorrezioneBustePagamenti_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the global N_transizione and returns to the calling form through Back_Form.
        N_transizione = 0
        Back_Form()
    End Sub
    Private Sub Totale_busta()

        ' Empty or non-numeric net pay and amount fields are reset to zero before the total is
        ' computed.
        If Not IsNumeric(EmolumentoNetto.Text) Then EmolumentoNetto.Text = "0,00"
        If IsNt(EmolumentoNetto.Text) Then EmolumentoNetto.Text = 0
        If IsNt(Acconti.Text) Then Acconti.Text = 0

        ' Sums both amount columns over every payment of the slip.
        sql = "SELECT "
        sql += vbCrLf + " sum(ImportoPrelievi) as Valuta,"
        sql += vbCrLf + " Sum(EuroPrelievi) as euro"
        sql += vbCrLf + " FROM "
        sql += vbCrLf + " busteTestaPagamento "
        sql += vbCrLf + " where idbusta=" & Id_Busta
        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                On Error Resume Next


                ' The total shown adds the two sums. For example, 30 in currency plus 70 in euro
                ' is displayed as 100 with two decimals. AggiornaTabellaPagamento writes each
                ' amount into one column only and puts 0 in the other.
                TotaleAcconti.Text = rrcd0.Fields("Valuta").Value + 0 + rrcd0.Fields("Euro").Value + 0
                TotaleAcconti.Text = FormatNumber(TotaleAcconti.Text, 2)
            Else
                TotaleAcconti.Text = "0,00"
            End If
            .Close()
        End With

    End Sub
    Private Sub AggiornaTabellaPagamento()
        ' Nothing is saved without a transaction number or an amount. Command1 runs
        ' RegistraPagamento first, so a newly generated number is already in N_Pagamento.
        If IsNt(N_Pagamento.Text) Then Exit Sub
        If IsNt(Acconti.Text) Then Exit Sub
        ' An existing payment id edits that row in place. Otherwise a new row is added, and only
        ' on insert are the transaction number and local site written; an edit keeps them.
        If Not IsNt(Id_Pagamento) Then
            'EDIT
            TblInput = "select * from busteTestaPagamento where id = " & Id_Pagamento
            rrcd14.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        Else
            'INSERT
            TblInput = "select * from busteTestaPagamento"
            rrcd14.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            With rrcd14
                .AddNew()
                .Fields("numerotransazione").Value = N_Pagamento.Text

                .Fields("idsedelocale").Value = Id_SedeGlobale

            End With
        End If

        With rrcd14

            ' These fields are written on both edit and insert. DataReport and DataPagamento both
            ' take the payment date, and IdGruppo is derived from the account through
            ' Conto_Collegato.
            .Fields("idsede").Value = Sede_Passaggio_Pagamento
            .Fields("DataReport").Value = DataPagamento.Text
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            .Fields("IdBusta").Value = Id_Busta
            .Fields("idconto").Value = C_contoCp
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            ' The description is the slip detail description from Visualizza_dettaglio with a Pag.
            ' prefix.
            .Fields("Description").Value = "Pag." & DataCombo2.Text
            ' Currency ids above 1001 store the amount in importoprelievi; other ids store it in
            ' europrelievi, and the other column is zeroed. For example, id 1001 with 50 gives
            ' europrelievi 50 and importoprelievi 0.
            If C_ValutaPagamento > 1001 Then
                .Fields("importoprelievi").Value = Acconti.Text
                .Fields("europrelievi").Value = 0
            Else
                .Fields("europrelievi").Value = Acconti.Text
                .Fields("importoprelievi").Value = 0


            End If
            .Fields("IdValuta").Value = C_ValutaPagamento
            .Fields("idProgettoRendiconto").Value = Cd_Progetto
            .Fields("DataPagamento").Value = DataPagamento.Text

        End With

        ' Cn_rcd1Update commits the row, then Close_rrcd releases the shared recordsets.
        Cn_rcd1Update(rrcd14)
        Close_rrcd()
    End Sub

    Private Sub RegistraPagamento()
        Dim NumeroTrans As Double
        Dim AccantonaAdesso As Double
        On Error Resume Next
        ' Errors are skipped for the whole method. A non-numeric amount therefore leaves
        ' AccantonaAdesso at 0, and the steps below still run.
        AccantonaAdesso = CDbl(Acconti.Text)

        ' With neither an amount nor a transaction number there is nothing to write.
        If IsNt(Acconti.Text) And IsNt(N_Pagamento.Text) Then
            Close_rrcd()
            Exit Sub
        End If
        ' An emptied amount on an existing transaction deletes that transaction's ledger rows for
        ' its number and site and calls AggiornaScadCanc, instead of writing new rows.
        If IsNt(Acconti.Text) And Not IsNt(N_Pagamento.Text) And Not IsNt(Sede_Passaggio_Pagamento) Then
            sql = "delete from PartitaDoppia"
            sql += vbCrLf + " WHERE NumeroTransazione = "
            sql &= CDbl(N_Pagamento.Text)
            sql += vbCrLf + " and idsede = "
            sql &= Sede_Passaggio_Pagamento
            EseguiSqlComm(sql)

            AggiornaScadCanc()
            Close_rrcd()
            Exit Sub
        End If


        ' A missing number means a new transaction. The value left in NumeroTrans after
        ' AggiornaProgressivoPrimaNota becomes the number, and Id_SedeGlobale becomes its site.
        If IsNt(N_Pagamento.Text) Then
            AggiornaProgressivoPrimaNota(NumeroTrans)
            N_Pagamento.Text = NumeroTrans
            Sede_Passaggio_Pagamento = Id_SedeGlobale
        Else
            NumeroTrans = CDbl(N_Pagamento.Text)

        End If
        With rrcd4

            ' The transaction's existing rows are deleted first, so a correction rewrites both
            ' ledger rows rather than adding to them.
            sql = "delete from PartitaDoppia"
            sql += vbCrLf + " WHERE NumeroTransazione = "
            sql &= CDbl(N_Pagamento.Text)
            sql += vbCrLf + " and idsede = "
            sql &= Sede_Passaggio_Pagamento

            EseguiSqlComm(sql)

            sql = "Select * from PartitaDoppia"
            sql += vbCrLf + " WHERE NumeroTransazione ="
            sql &= CDbl(N_Pagamento.Text)
            sql += vbCrLf + " and idsede = "
            sql &= Sede_Passaggio_Pagamento
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' If a row still matches after the delete, it is reused after MoveFirst. Otherwise a
            ' new row is keyed by site and number.
            If .EOF Then
                .AddNew()
                .Fields("idsede").Value = Sede_Passaggio_Pagamento
                .Fields("numerotransazione").Value = NumeroTrans


            Else
                .MoveFirst()
            End If
            ' First row: the payment account C_contoCp, contact 0 and the fixed project id
            ' 10000001. All four amount columns are zeroed before one of them is set.
            .Fields("idsedeamm").Value = C_SedeAmm
            .Fields("idsedecompetenza").Value = C_SedeCompetenza
            .Fields("idprogetto").Value = 10000001
            .Fields("DataTransazione").Value = Me.DataPagamento.Text
            .Fields("DataReport").Value = Me.DataPagamento.Text
            .Fields("Description").Value = Me.DescrizionePagamento.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = C_contoCp
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            On Error Resume Next
            ' The badge is written only for accounts where F_UsaBadge holds, and it is taken from
            ' the contact through F_Badge.
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = F_Badge(C_Contatto)

            .Fields("idContatto").Value = 0
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            ' The amount goes on one side only. Currency ids above 1001 use the importo columns
            ' and others use the euro columns. Credito makes it a deposit; any other sign makes it
            ' a withdrawal. The second row below takes the opposite side.
            If C_ValutaPagamento > 1001 Then
                If Combo1.Text = "Credito" Then
                    .Fields("importodepositi").Value = AccantonaAdesso
                    .Fields("importoprelievi").Value = 0
                    .Fields("europrelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                Else
                    .Fields("europrelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = AccantonaAdesso
                End If
            Else
                If Combo1.Text = "Credito" Then
                    .Fields("eurodepositi").Value = AccantonaAdesso
                    .Fields("europrelievi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("importodepositi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = AccantonaAdesso
                End If
            End If
            ' A negative amount is moved to the opposite column as a positive value. For example,
            ' Debito in euro with -50 gives europrelievi -50, which becomes eurodepositi 50 and
            ' europrelievi 0; the next check then sees 50 and leaves it.
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            .Fields("IdValuta").Value = C_ValutaPagamento
            .Fields("idProgettoRendiconto").Value = Cd_Progetto

            On Error Resume Next
            ' For currency id 1001 the importo columns copy the euro ones. DValuta and AValuta end
            ' at 0 either way, because both are multiplied by 0.
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            ' Saves the first row before AddNew starts the second row on the same recordset.
            Cn_rcd1Update(rrcd4)

            ' Second row: same site, number, dates and description, but the contact's account
            ' C_Conto and the contact id, with the amount on the opposite side. For example,
            ' Debito 100 in euro gives europrelievi 100 on the first row and eurodepositi 100
            ' here, so the pair balances.
            .AddNew()
            .Fields("idsede").Value = Sede_Passaggio_Pagamento
            .Fields("numerotransazione").Value = NumeroTrans
            .Fields("idsedeamm").Value = C_SedeAmm
            .Fields("idsedecompetenza").Value = C_SedeCompetenza
            .Fields("idprogetto").Value = 10000001
            .Fields("DataTransazione").Value = Me.DataPagamento.Text
            .Fields("DataReport").Value = Me.DataPagamento.Text
            .Fields("Description").Value = Me.DescrizionePagamento.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = C_Conto
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("idContatto").Value = C_Contatto
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            If C_ValutaPagamento > 1001 Then
                If Combo1.Text = "Credito" Then
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = AccantonaAdesso
                    .Fields("europrelievi").Value = 0
                    .Fields("eurodepositi").Value = 0

                Else
                    .Fields("europrelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("importodepositi").Value = AccantonaAdesso
                    .Fields("importoprelievi").Value = 0

                End If
            Else
                If Combo1.Text = "Credito" Then
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = AccantonaAdesso
                    .Fields("importoprelievi").Value = 0
                    .Fields("importodepositi").Value = 0

                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = AccantonaAdesso
                    .Fields("europrelievi").Value = 0

                End If
            End If
            ' Same sign normalisation as for the first row.
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            .Fields("IdValuta").Value = C_ValutaPagamento
            .Fields("idProgettoRendiconto").Value = Cd_Progetto

            On Error Resume Next
            ' Same badge rule as on the first row, now checked for the contact's account C_Conto.
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = F_Badge(C_Contatto)
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            Cn_rcd1Update(rrcd4)
        End With

' Both rows are saved; the shared recordsets are closed on the way out.
Uscita:
        Close_rrcd()
        Exit Sub
        Resume Uscita
    End Sub
    Private Sub Visualizza()

        Dim Rs As ADODB.Recordset = New ADODB.Recordset()
        Dim rs2 As ADODB.Recordset = New ADODB.Recordset()

        ' Without a slip id nothing is read.
        If IsNt(Id_Busta) Then
            Exit Sub
        End If
        ' Reads the slip header and takes its contact first; the code expects the header row to
        ' exist.
        rs2.Open("Select * from bustetesta where idbusta=" & Id_Busta, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        C_Contatto = rs2.Fields("idContatto").Value


        ' The contact's name fills DataCombo1 and its type fills TipoAnagrafica. Its accounts are
        ' then resolved in the same way as in DataCombo1's handlers.
        Rs.Open("Select nomesocietà, idtipoanagrafica from contatti where idcontatto=" & C_Contatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            DataCombo1.Text = Rs.Fields(0).Value
            TipoAnagrafica = Rs.Fields(1).Value
        End If
        Rs.Close()
        If Not IsNt(C_Contatto) Then
            Variabile_passaggio = C_Contatto
            C_Conto = IdContoRiLeggi(Variabile_passaggio)
            c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
        End If
        ' Debito_Credito from the header sets Combo1, which decides the ledger sides in
        ' RegistraPagamento.
        Combo1.Text = rs2.Fields("Debito_Credito").Value

        Me.Databusta.Text = rs2.Fields("databusta").Value
        ' The report date is copied only when it is a valid date; otherwise DataReport keeps its
        ' current text.
        If IsDate(rs2.Fields("DataReport").Value) Then
            DataReport.Text = rs2.Fields("DataReport").Value
        End If

        C_SedeCompetenza = rs2.Fields("idsede").Value
        C_SedeAmm = rs2.Fields("idsedeamm").Value
        ' When the header has no administrative site, the competence site is used for both.
        If IsNt(C_SedeAmm) Then
            C_SedeAmm = C_SedeCompetenza
        End If

        C_Valuta = rs2.Fields("IdValuta").Value
        NumeroTransazione.Text = rs2.Fields("numerotransazione").Value
        ' The header's idsedelocale goes to Sede_Passaggio, which is separate from the field
        ' Sede_Passaggio_Pagamento used for payments.
        Sede_Passaggio = rs2.Fields("idsedelocale").Value
        Cd_Progetto = rs2.Fields("idprogetto").Value
        EmolumentoNetto.Text = FormatNumber(rs2.Fields("NettoInBusta").Value, 2)
        rs2.Close()
        ' Site, currency and project texts are looked up by id after the header recordset is
        ' closed.
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        Combo2.Text = CaricaValore("progetti", "titolobreve", "id", Cd_Progetto)
    End Sub
    Private Sub Visualizza_Pagamento()
        Dim rs As ADODB.Recordset = New ADODB.Recordset()
        ' Errors are skipped, so each step that fails, for example when there is no current row,
        ' is passed over.
        On Error Resume Next
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        On Error Resume Next

        PosDgv2 = 0
        PosDgv2 = DataGrid2.CurrentRow.Index

        ' Storing the row id makes the next save an edit of this row in AggiornaTabellaPagamento.
        Id_Pagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("id").Value
        C_contoCp = 0

        ' C_contoCp is cleared first, so a row without an account leaves no account selected.
        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value) Then
            C_contoCp = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
        End If

        Me.DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp)


        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedeamm").Value) Then
            C_SedeAmm = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedeamm").Value
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        ' The euro amount is read first and the currency amount second. When both cells pass IsNt,
        ' Acconti ends up showing the currency amount.
        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("europrelievi").Value) Then : Acconti.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("europrelievi").Value, 2) : End If
        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value) Then : Acconti.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value, 2) : End If
        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataPagamento").Value) Then : DataPagamento.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataPagamento").Value : End If
        ' The transaction number and site identify the PartitaDoppia rows that RegistraPagamento
        ' deletes and rewrites.
        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("numerotransazione").Value) Then : N_Pagamento.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("numerotransazione").Value : End If
        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsede").Value) Then : Sede_Passaggio_Pagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsede").Value : End If

        ' An empty payment description falls back to the slip detail description.
        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value) Then : DescrizionePagamento.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
        Else : DescrizionePagamento.Text = DataCombo2.Text : End If

        ' The currency id is kept for the save, and its name is looked up for DataCombo3.
        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value) Then
            C_ValutaPagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value
            rs.Open("Select descrizione from valute where id=" & C_ValutaPagamento, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rs.EOF Then
                DataCombo3.Text = rs.Fields(0).Value
            End If
            rs.Close()


        End If
        DescrizionePagamento.Focus()

    End Sub
    Private Sub Visualizza_dettaglio()
        On Error Resume Next

        ' Reads the slip's detail rows but uses only the row the recordset opens on, since it is
        ' never moved.
        sql = "SELECT "
        sql += vbCrLf + " T.idbusta, "
        sql += vbCrLf + " T.IdProgetto,"
        sql += vbCrLf + " P.titolobreve,"
        sql += vbCrLf + " T.IDConto, "
        sql += vbCrLf + " C.NomeConto, "
        sql += vbCrLf + " T.PercentualeProgetto,"
        sql += vbCrLf + " T.importoDepositi,"
        sql += vbCrLf + " T.EuroDepositi,"
        sql += vbCrLf + " T.Description,"
        sql += vbCrLf + " T.Ref_Nr,"
        sql += vbCrLf + " T.IDConto1,"
        sql += vbCrLf + " gruppicoge.IDGruppo, "
        sql += vbCrLf + " gruppicoge.BudgetItem,"
        sql += vbCrLf + " gruppicoge.Dettagli, "
        sql += vbCrLf + " T.id, "
        sql += vbCrLf + " P.id as idprog"
        sql += vbCrLf + " FROM "
        sql += vbCrLf + " ((bustedettaglio AS T "
        sql += vbCrLf + " LEFT JOIN "
        sql += vbCrLf + " Conti AS C ON T.IDConto = C.IdConto)"
        sql += vbCrLf + " LEFT JOIN "
        sql += vbCrLf + " Progetti AS P ON T.IdProgetto = P.ID) "
        sql += vbCrLf + " left JOIN "
        sql += vbCrLf + " gruppicoge   ON C.idGruppoCoge = gruppicoge.IDGruppo "
        sql += vbCrLf + " where T.idbusta=" & Id_Busta
        With rrcd30
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Id_busta_dettaglio and Cd_Progetto come from that row; Cd_Progetto is read again
            ' just before the close.
            Id_busta_dettaglio = .Fields("id").Value

            Cd_Progetto = .Fields("idprogetto").Value

            ' The project title is shown unless the id is 10000001, the same fixed id
            ' RegistraPagamento writes to the ledger.
            If Not IsNt(Cd_Progetto) Then
                If IsNt(Cd_Progetto) Or Cd_Progetto <> 10000001 Then
                    Combo2.Text = .Fields("titolobreve").Value
                End If
            End If
            ' Accounts are reloaded now that Cd_Progetto is known.
            CaricaConti()
            ' idconto1 goes to C_spese, and idconto is shown by name in Combo5 through a TextBox
            ' reference.
            If Not IsNt(.Fields("idconto1").Value) Then C_spese = .Fields("idconto1").Value
            If Not IsNt(.Fields("idconto").Value) Then
                Cd_conto = .Fields("idconto").Value


                Dim ComboTemp As TextBox
                ComboTemp = Combo5

                ComboTemp.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
                ComboTemp = Nothing

            End If

            If Not IsNt(.Fields("percentualeprogetto").Value) Then percentualeprogetto = .Fields("percentualeprogetto").Value
            C_SedeAmm = .Fields("idsedeamm").Value
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            ' The detail description feeds DataCombo2, which later serves as the payment
            ' description prefix and fallback.
            If Not IsNt(.Fields("Description").Value) Then DataCombo2.Text = .Fields("Description").Value
            If Not IsNt(.Fields("Ref_Nr").Value) Then
                Ref_Nr.Text = .Fields("Ref_Nr").Value
            End If

            Cd_Progetto = .Fields("idprogetto").Value
            .Close()
        End With
    End Sub
    Private Sub Prepara_inserimento()
        ' Clears only the amount and payment date. Id_Pagamento is untouched, so a payment loaded
        ' earlier still decides between edit and insert.
        Acconti.Text = ""
        DataPagamento.Text = ""

    End Sub
    Private Sub Azzera()
        Errore_Dati = False
        Acconti.Text = "0,00"
        N_Pagamento.Text = ""
        DataPagamento.Text = ""
        ' Zeroing Id_Pagamento makes the next save insert a new payment row.
        Id_Pagamento = 0

    End Sub
    Private Sub CaricaConti()
        ' Needs a project; without one it returns and leaves the list unchanged.
        If IsNt(Cd_Progetto) Then Exit Sub
        sql = "select conti.idconto, "
        sql += vbCrLf + " conti.NomeConto,"
        sql += vbCrLf + " conti.contoreport,"
        sql += vbCrLf + " conti.IdProgetto,"
        sql += vbCrLf + " conti.IdGruppoCoge,"
        sql += vbCrLf + " conti.IDTipoConto, "
        sql += vbCrLf + " conti.idmastro,  "
        sql += vbCrLf + " gruppicoge.budgetitem"
        sql += vbCrLf + " from  conti "
        sql += vbCrLf + " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        sql += vbCrLf + " where  "

        ' Lists accounts whose idgruppi starts with C.IV and whose idmastro is 3, plus each of the
        ' three configured accounts that is set, all excluding IdChiave values ending in .0. For
        ' example, with only F_AnticipiItalia = 250 the filter reads ((idgruppi like 'C.IV%' and
        ' idmastro = 3) or (Conti.idconto = 250)) and not (IdChiave Like '%.0').
        sql += vbCrLf + " ((Conti.idgruppi like 'C.IV%' and idmastro = 3)"
        If Not IsNt(F_AnticipiEspatriati) Then sql += vbCrLf + " or " & "(Conti.idconto = " & F_AnticipiEspatriati & ")"
        If Not IsNt(F_AnticipiItalia) Then sql += vbCrLf + " or " & "(Conti.idconto = " & F_AnticipiItalia & ")"
        If Not IsNt(F_ContoFdoGaranzia) Then sql += vbCrLf + " or " & "(Conti.idconto = " & F_ContoFdoGaranzia & ")"
        Stringa = ".0"
        sql += vbCrLf + " ) and not (IdChiave Like '%" & Stringa & "')"
        sql += vbCrLf + " order by conti.NomeConto"
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")

        On Error Resume Next
        On Error Resume Next
        ' After the reload, the text is restored from C_contoCp, with an empty id treated as 0.
        If IsNt(C_contoCp) Then C_contoCp = 0
        Me.DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp)
    End Sub


    Private Sub DataPagamento_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataPagamento.Enter
        ' An empty payment date defaults to the slip date.
        If IsNt(DataPagamento.Text) Then DataPagamento.Text = Databusta.Text
        With DataPagamento
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub DataPagamento_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataPagamento.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim DataValida As Boolean

        ' Enter or Tab validates the date through Formatta_data. A valid date is written back and
        ' focus moves to the save button; otherwise the text is reselected.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Dim TestoData As String = DataPagamento.Text
            Formatta_data(TestoData, DataValida)
            If Not DataValida Then
                With DataPagamento
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
                DataPagamento.Focus()
            Else
                DataPagamento.Text = TestoData
                Command1.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        ' F12 resets the template and every existing row to 19 pixels, the height Ridimensiona
        ' sets.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        End If

    End Sub

    Private Sub TraduciFormCorrezioneBustePagamenti()
        On Error Resume Next
        ' Sets captions by client language code. Any code other than EN, ES, PO or FR gets the
        ' Italian texts.
        Select Case Id_LinguaClient
            Case "EN" '    Eng
                Frame1.Text = "Fees"
                Frame3.Text = "Payment"
                Label1.Text = "Receiver"
                Label10.Text = "Payments"
                Label11.Text = "Field"
                Label12.Text = "Description"
                Label13.Text = "Ref. Nr."
                Label14.Text = "Currency"
                Label2.Text = "Currency"
                Label22.Text = "Branch"
                Label26.Text = "Amount"
                Label3.Text = "Debit or Credit"
                Label34.Text = "Net fee"
                Label35.Text = "Rcd.Nr.debit"
                Label36.Text = "Payslip Management - Amend Payments"
                Label37.Text = "Report Date"
                Label38.Text = "Project"
                Label4.Text = "Payslip Date"
                Label5.Text = "Debit"
                Label6.Text = "Rcd.Nr. For Payment"
                Label7.Text = "Date"
                Label8.Text = "Description"
                Label9.Text = "Budget Item"

            Case "ES" 'Spa
                Frame1.Text = "Honorarios"
                Frame3.Text = "Pago"
                Label1.Text = "Colaborador"
                Label10.Text = "Pagos"
                Label11.Text = "Rama Adm."
                Label12.Text = "Descripción"
                Label13.Text = "Ref. Nº."
                Label14.Text = "Moneda"
                Label2.Text = "Moneda"
                Label22.Text = "Rama Principal"
                Label26.Text = "Importe"
                Label3.Text = "Débito o Crédito"
                Label34.Text = "Honorarios Netos"
                Label35.Text = "Nr.Reg. débito"
                Label36.Text = "Gestión de Boleta de pago - Emendar Pagos"
                Label37.Text = "Informe Fecha"
                Label38.Text = "Proyecto"
                Label4.Text = "Fecha B.Pago"
                Label5.Text = "A deuda"
                Label6.Text = "Rcd.Nr. Para el Pago"
                Label7.Text = "Fecha"
                Label8.Text = "Descripción"
                Label9.Text = "Itens de orçamento"

            Case "PO" 'Por
                Frame1.Text = "Emolumentos"
                Frame3.Text = "Pago"
                Label1.Text = "Colaborador"
                Label10.Text = "Pagamentos"
                Label11.Text = "Filial debitado"
                Label12.Text = "Descrição"
                Label13.Text = "Ref. Nº"
                Label14.Text = "Moeda"
                Label2.Text = "Moeda"
                Label22.Text = "Filial Comp."
                Label26.Text = "Valor"
                Label3.Text = "Dívida ou Reversão"
                Label34.Text = "Emolumentos Net"
                Label35.Text = "Nr.Reg. Dívida"
                Label36.Text = "Gestão de Folha de pagamento - pagamentos"
                Label37.Text = "Data do relatório"
                Label38.Text = "Projeto"
                Label4.Text = "Data Folha de p."
                Label5.Text = "A dívida"
                Label6.Text = "Nr.Reg.Pagamento"
                Label7.Text = "Data"
                Label8.Text = "Descrição"
                Label9.Text = "Artículos presupuestarios"
            Case "FR"
                Frame1.Text = "Émoluments"
                Frame3.Text = "Paie"
                Label1.Text = "Collaborateur"
                Label10.Text = "Paiements"
                Label11.Text = "Branche Adm"
                Label12.Text = "Description"
                Label13.Text = "Réf. N°"
                Label14.Text = "Devise"
                Label2.Text = "Devise"
                Label22.Text = "Branche Compétence"
                Label26.Text = "Montant"
                Label3.Text = "Dette ou Reversal"
                Label34.Text = "Émoluments net"
                Label35.Text = "Nr.Reg. dette"
                Label36.Text = "Gestion de paie - Paiements"
                Label37.Text = "Date du rapport"
                Label38.Text = "Projet"
                Label4.Text = "Date Bulletin"
                Label5.Text = "Une dette"
                Label6.Text = "Nr.Reg.Pagamento"
                Label7.Text = "Date"
                Label8.Text = "Description"
                Label9.Text = "Postes budgétaires"

            Case Else
                Frame1.Text = "Emolumenti"
                Frame3.Text = "Pagamento"
                Label1.Text = "Collaboratore"
                Label10.Text = "Pagamenti"

                Label11.Text = "Sede Amministrativa"
                Label12.Text = "Descrizione"
                Label13.Text = "Ref. Nr."
                Label14.Text = "Valuta"
                Label2.Text = "Valuta"
                Label22.Text = "Sede Competenza"
                Label26.Text = "Importo"
                Label3.Text = "Debito o Storno"
                Label34.Text = "Emolumento netto"
                Label35.Text = "Nr.Reg. Debito"
                Label36.Text = "Gestione Buste Paga - Correzione Pagamenti"
                Label37.Text = "Data report"
                Label38.Text = "Progetto"
                Label4.Text = "Data busta"

                Label5.Text = "A debito"
                Label6.Text = "Nr.Reg.Pagamento"
                Label7.Text = "Data"
                Label8.Text = "Descrizione"
                Label9.Text = "Budget Item"
        End Select
    End Sub


End Class
