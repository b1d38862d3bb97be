' Lists the supplier payment batches that are neither presented nor paid, lets the user pick one,
' and then either deletes it or hands it to an emission form for confirmation or correction.
' Ridimensiona fills the grid with one row per batch grouping. A double-click stores the chosen
' batch number, its Sepa flag and its transaction number in shared variables and enables the two
' buttons. Command1 undoes and removes the batch; Command2 hides this form and opens the matching
' emission form, and Activated reloads the grid when the Ripeti flag shows the form is coming back
' from it. On load, the Sepa flags of three payment tables are recomputed before the first grid
' fill.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB

Friend Class PagamentiDistintaModifica
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Replaced by a fresh command from cs on every reload, then disposed once the reader has been
	''' loaded.
	''' </summary>
	Dim Command01 As New SqlClient.SqlCommand
	''' <summary>
	''' Row index and first visible row saved on double-click and applied again after each reload,
	''' so the selection and scroll position survive a refresh.
	''' </summary>
	Dim PosDgv1 As Integer
	Dim PosStart1 As Integer
	Dim StringaExportDataGrid1 As String
	Dim DataDefinitiva As Date
	Dim C_Sede As Short
	''' <summary>
	''' Progress bar step (P) and running value (PP) used while Command1 walks the batch rows.
	''' </summary>
	Dim PP, P As Decimal
	Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")
	''' <summary>
	''' Rebuilds the grid from the database and applies column layout. Rows are grouped on every
	''' non-aggregate column, so a batch whose rows differ in Sepa, Manuale or bank shows as several
	''' lines with the same NumeroDistinta; three rows of 100, 200 and 50 that share all of them
	''' give one line with Importo 350.
	''' </summary>
	Private Sub Ridimensiona()

        On Error Resume Next

        ' Column order matters: the grid setup below addresses columns by index 0 to 10, so adding
        ' or moving a selected field shifts every width, format and header.
        sql = "Select "
        sql = sql & vbNewLine & " NumeroDistinta,"
        sql = sql & vbNewLine & " DataPresentazione,"
        sql = sql & vbNewLine & " c.NomeConto,"
        sql = sql & vbNewLine & " V.Descrizione, "
        sql = sql & vbNewLine & " sum(ImportoPagamento) as Importo,"
        sql = sql & vbNewLine & " Sepa,"
        sql = sql & vbNewLine & " Estero,"
        sql = sql & vbNewLine & " PagInEuro,"
        ' Unnamed column that reads 'Invio Fdi' only when Manuale is 2 and is blank otherwise; its
        ' header is set to "Inv.Fdi" below.
        sql = sql & vbNewLine & " CASE WHEN Manuale = 2 THEN 'Invio Fdi' ELSE '' END,"
        sql = sql & vbNewLine & " IDBanca,"
        ' Batches with no transaction number show 0 instead of null.
        sql = sql & vbNewLine & " ISNULL(Max(NumeroTransazione), 0) as NumeroTransazione"
        sql = sql & vbNewLine & " from "
        sql = sql & vbNewLine & " FornitoriEmettiPagamenti inner join Conti C on C.idconto = FornitoriEmettiPagamenti.idBanca"
        sql = sql & vbNewLine & " LEFT JOIN Valute V ON V.Id = FornitoriEmettiPagamenti.IdValuta"
        ' Under SQL null logic NOT (NULL = 1) is unknown, so rows whose Presentata is null are
        ' left out as well as presented ones.
        sql = sql & vbNewLine & " where  (NOT (FornitoriEmettiPagamenti.Presentata = 1))"
        sql = sql & vbNewLine & " AND Pagato =0"
        sql = sql & vbNewLine & " group by"
        sql = sql & vbNewLine & " NumeroDistinta,"
        sql = sql & vbNewLine & " DataPresentazione,"
        sql = sql & vbNewLine & " c.NomeConto,"
        sql = sql & vbNewLine & " V.Descrizione, "
        sql = sql & vbNewLine & " Sepa,"
        sql = sql & vbNewLine & " Estero,"
        sql = sql & vbNewLine & " PagInEuro,"
        sql = sql & vbNewLine & " Manuale,"
        sql = sql & vbNewLine & " IDBanca"
        sql = sql & vbNewLine & " order by"
        sql = sql & vbNewLine & " NumeroDistinta,"
        sql = sql & vbNewLine & " DataPresentazione,"
        sql = sql & vbNewLine & " c.NomeConto"

        Apri_Cs()

        ' A new table is bound on each call, so nothing from the previous load is kept.
        Elenco = New DataTable

        Command01 = cs.CreateCommand

        Command01.CommandText = sql

        StringaExportDataGrid1 = Command01.CommandText

        Elenco.Clear()

        Elenco.Load(Command01.ExecuteReader)

        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim Source As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = Source

        ' Each header cell is wrapped in an auto-filter header so the user can filter the grid
        ' column by column.
        If (DataGrid1.DataSource IsNot Nothing) Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!,
                                                        GraphicsUnit.Pixel)
            Next
        End If

        ' Same height the F12 key restores.
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command01)

        ' Editing stays allowed only while the data source is being bound; afterwards the grid and
        ' every column are read-only.
        DataGrid1.ReadOnly = True
        On Error Resume Next
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns.Item(i).ReadOnly = True
        Next i

        DataGrid1.Columns.Item(0).Width = 100
        DataGrid1.Columns.Item(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns.Item(1).Width = 100
        DataGrid1.Columns.Item(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns.Item(2).Width = 250
        DataGrid1.Columns.Item(3).Width = 50
        DataGrid1.Columns.Item(4).Width = 100
        DataGrid1.Columns.Item(5).Width = 50
        DataGrid1.Columns.Item(6).Width = 50
        DataGrid1.Columns.Item(7).Width = 50
        DataGrid1.Columns.Item(7).HeaderText = "Euro"
        DataGrid1.Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns.Item(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns.Item(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns.Item(8).Width = 110
        DataGrid1.Columns.Item(8).HeaderText = "Inv.Fdi"
        ' IDBanca is fetched only for grouping and NumeroTransazione for the double-click; both
        ' stay hidden.
        DataGrid1.Columns.Item(9).Visible = False
        DataGrid1.Columns.Item(10).Visible = False

        ' Importo shows thousands separators and two decimals, e.g. 1234.5 as 1,234.50.
        DataGrid1.Columns.Item(4).DefaultCellStyle.Format = "#,##0.00"
        On Error Resume Next
        ' Clears the selection the grid puts on the first row after binding.
        DataGrid1.Rows(0).Selected = False

        ' Restores the scroll offset and row saved by the double-click; with errors resumed, an
        ' index that no longer exists after the reload just leaves that step undone.
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1

            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
	End Sub
	
	''' <summary>
	''' Deletes the selected batch. Each invoice in it is unblocked and its installment rows are
	''' removed first, because the loop reads IdScadenziario from the batch rows that are deleted
	''' afterwards.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

		If IsNt(Id_Distinta) = True Then Exit Sub
		
		' Nothing changes unless the user confirms.
		If MsgBox(S_Sicuro(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
		
		On Error GoTo Command1_Click_Error

        ' Keyset cursor so RecordCount is available; MoveLast is done before reading it so the
        ' count covers every row.
        rrcd1.Open("select * from FornitoriEmettiPagamenti where numerodistinta=" & Id_Distinta, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ProgressBar1.Visible = True

        If rrcd1.EOF = False Then
			rrcd1.MoveLast()
			
			'Riabilito le fatture
            PP = 0 : P = 0
            ' Step per row: with a Maximum of 100 and 8 rows, P is 12.5, so the bar advances 12.5
            ' per row.
            P = ProgressBar1.Maximum / rrcd1.RecordCount

			rrcd1.MoveFirst()
		End If
		
		Do Until rrcd1.EOF = True
            ' Unblocking the scheduled payment lets it be chosen again in a later batch.
            sql = "update fornitoripagamenti set bloccata =0 where id = " & rrcd1.Fields("IdScadenziario").Value
            EseguiSqlComm(sql)


            EseguiSqlComm("delete from fornitoriratepagamenti where idrata = " & rrcd1.Fields("IdScadenziario").Value)

            ' Starts over from 0 rather than push the value past Maximum.
            If PP + P > ProgressBar1.Maximum Then PP = 0

            PP += P
            ProgressBar1.Value = PP
            rrcd1.MoveNext()
		Loop 
		
		rrcd1.Close()

        ProgressBar1.Visible = False

        sql = "delete "
        sql = sql & vbNewLine & " FROM "
        sql = sql & vbNewLine & " FornitoriEmettiPagamenti  "
        sql = sql & vbNewLine & " where "
        sql = sql & vbNewLine & " NumeroDistinta = " & Id_Distinta

        ' Batch rows are removed only after the loop has used them.
        EseguiSqlComm(sql)

        ' The prepared payments carrying the same batch number are removed too, so the batch
        ' leaves no rows behind.
        sql = "DELETE FROM FornitoriPreparaPagamenti"
        sql = sql & vbNewLine & " where numerodistinta=  " & Id_Distinta
        cn.Execute(sql)

        ' From here errors are ignored, so a failed refresh does not reach the error handler after
        ' the deletion has already been done.
        On Error Resume Next
        Ridimensiona()
        ' Clears the stored batch number of the batch just deleted.
        Id_Distinta = 0
        Exit Sub

Command1_Click_Error: 

        MsgBox(Err().Description)
        ' Shows the error and stops, so the batch rows are not deleted after a failed step.
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then rrcd1.Close()
        ProgressBar1.Visible = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Opens the emission form for the selected batch, after checking the user's permission. Batch
    ''' type 2 goes to PagamentiEmissione4 and any other type to PagamentiEmissione2. Ripeti is set
    ''' so that Activated reloads the grid when this form is shown again; the form is hidden, not
    ''' closed, so FormClosed does not run.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If AB_EmettiPagamenti = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If


        If IsNt(Id_Distinta) = True Then Exit Sub

        If F_TipoDistintaP(Id_Distinta) = 2 Then
            LoadForm("PagamentiEmissione4", True)
            Ripeti = True
            Me.Hide()
        Else
            LoadForm("PagamentiEmissione2", True)
            Ripeti = True
            Me.Hide()
        End If
    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Records the clicked batch in shared variables and saves the grid position. Cells are read by
    ''' column name, so these reads do not depend on column order the way the index-based layout
    ''' does.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick

        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        Dim CheckSepa As Boolean = False

        If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Sepa").Value Then
            CheckSepa = True
        Else
            CheckSepa = False
        End If

        P_Sepa = CheckSepa

        Id_Distinta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NumeroDistinta").Value
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NumeroTransazione").Value

        ' The buttons follow whether a batch number was read from the row.
        If IsNt(Id_Distinta) Then
            Command1.Enabled = False
            Command2.Enabled = False
        Else
            Command1.Enabled = True
            Command2.Enabled = True
            Command2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Translates the captions, clears any previous selection, then recomputes the Sepa flags
    ''' before the first grid fill, so the grid's Sepa column and the value the double-click reads
    ''' reflect the current Stati table.
    ''' </summary>
    Private Sub PagamentiDistintaModifica_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormPagamentiDistintaModifica()

        On Error Resume Next
        Id_Distinta = 0
        Ripeti = False


        ' Sepa becomes 1 only for rows with IdValuta 1001 whose IdStato matches a Stati row with
        ' Sepa = 1; the next statement sets 0 on all others. A row with IdValuta 1001 whose state
        ' has Sepa = 0 therefore gets 0.
        sql = "update FornitoriEmettiPagamenti   set Sepa = 1"
        sql = sql & vbNewLine & "Where IdValuta = 1001  "
        sql = sql & vbNewLine & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriEmettiPagamenti.IdStato)  "

        cn.Execute(sql)

        sql = "update FornitoriEmettiPagamenti   set Sepa = 0"
        sql = sql & vbNewLine & "Where   NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriEmettiPagamenti.IdStato)  "
        ' A row with null IdValuta or a null IdStato gets 0.
        sql = sql & vbNewLine & "OR IdValuta IS NULL OR NOT IdValuta = 1001  "

        cn.Execute(sql)


        ' Same rule applied to the manual prepared payments.
        sql = "update FornitoriPreparaPagamentiManServer set Sepa = 1"
        sql = sql & vbNewLine & "Where IdValuta = 1001  "
        sql = sql & vbNewLine & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamentiManServer.IdStato)  "

        cn.Execute(sql)

        sql = "update FornitoriPreparaPagamentiManServer set Sepa = 0"
        sql = sql & vbNewLine & "Where   NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamentiManServer.IdStato)  "
        sql = sql & vbNewLine & "OR IdValuta IS NULL OR NOT IdValuta = 1001  "

        cn.Execute(sql)

        ' Same rule applied to the definitive batch table.
        sql = "update PagamentiDistintaDefinitiva   set Sepa = 1"
        sql = sql & vbNewLine & "Where IdValuta = 1001  "
        sql = sql & vbNewLine & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=PagamentiDistintaDefinitiva.IdStato)  "

        cn.Execute(sql)


        sql = "update PagamentiDistintaDefinitiva   set Sepa = 0"
        sql = sql & vbNewLine & "WHERE (NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=PagamentiDistintaDefinitiva.IdStato)  "
        sql = sql & vbNewLine & "OR IdValuta IS NULL OR NOT IdValuta = 1001 ) "

        cn.Execute(sql)

        ' Buttons start in the state that matches the cleared batch number; the double-click
        ' enables them.
        If IsNt(Id_Distinta) Then
            Command1.Enabled = False
            Command2.Enabled = False
        Else
            Command1.Enabled = True
            Command2.Enabled = True
            Command2.Focus()
        End If

        On Error Resume Next

        Ridimensiona()

    End Sub

    Private Sub PagamentiDistintaModifica_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next

        ' Any error from Back_Form is ignored while the form closes.
        Back_Form()

    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next

        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.F12
                ' F12 puts the height of the rows shown, and of rows created later, back to 19.
                DataGrid1.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid1.Rows
                    r.Height = 19
                Next
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Runs on every activation, but reloads only once after returning from the emission form: the
    ''' selection is cleared, the grid refreshed, and Ripeti reset so later activations skip the
    ''' reload.
    ''' </summary>
    Private Sub PagamentiDistintaModifica_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Ripeti = True Then
            Id_Distinta = 0
            Ridimensiona()
            Ripeti = False
        End If
    End Sub

    ''' <summary>
    ''' Sets the button and title captions from Id_LinguaClient; any code other than EN, ES, PO and
    ''' FR gets the Italian text.
    ''' </summary>
    Private Sub TraduciFormPagamentiDistintaModifica()

        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Command2.Text = "Confirm/Correct"
                Label21.Text = "Edit Ri.Ba. Payments"
            Case "ES"
                Command2.Text = "Confirmar/Enmendar"
                Label21.Text = "Enmendar pagos de facturas"
            Case "PO"
                Command2.Text = "Confirmar/Corrigir"
                Label21.Text = "Correção Pagamento de contas"
            Case "FR"
                Command2.Text = "Confirmer/Corriger"
                Label21.Text = "Correction paiements de factures"
            Case Else
                Command2.Text = "Conferma/Correggi"
                Label21.Text = "Correzione Distinta Pagamenti"
        End Select

    End Sub


End Class
