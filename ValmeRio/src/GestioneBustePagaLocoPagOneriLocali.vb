' Records payments against local-charge accounts and shows which balances are still open. On load,
' AggiornaDati prepares a per-PC work table, fills the combos and builds the grid of open balances
' through Ridimensiona. Handlers share form-level state: a grid double-click (via
' CaricaDebitoOneri) or the combos set the charge account, project, offices, currency and
' counterpart account. Command2 validates that state and calls Registra. Registra first calls
' RegistraPrimaNota, which writes a two-row Partitadoppia posting under a new transaction number
' and refreshes the grid. It then calls SalvaRigaOneri, which copies the charge row into the work
' table under that same number.
Imports System.Data.SqlClient
Friend Class GestioneBustePagaLocoPagOneriLocali
		Inherits System.Windows.Forms.Form
	Dim I_progetto As Double
	''' <summary>
	''' Counterpart bank or cash account chosen in DCBanca; RegistraPrimaNota posts its second row
	''' here, and saving is refused while it is empty.
	''' </summary>
	Dim C_contoCp As Integer
	Dim c_conto1 As Integer
	Dim Cd_conto As Double
	Dim C_IdGruppoC As Double
	''' <summary>
	''' Currency id of the payment; ids above 1001 fill the original-currency columns and convert to
	''' euro through Cambio, while 1001 and below fill only the euro columns.
	''' </summary>
	Dim C_valutaPagamento As Double
	''' <summary>
	''' Charge account being paid; it is set at load from Id_ContoOneriLocali, by DCIrpef, by a grid
	''' double-click and by CaricaDebitoOneri, and it is the account of the first ledger row.
	''' </summary>
	Dim C_Irpef As Double
	Dim C_Progetto As Double
	Dim Cd_descrizione As String
	Dim Errore As Boolean
	Dim Stringa As String
	Dim sql As String
	Dim ImportoConVirgola As String
	Dim TempProgetto As Integer
	''' <summary>
	''' Office the posting is charged to (IdSedeCompetenza); C_SedeAmm below is the administering
	''' office, and the two are set to the same value when UsaSedeAmm is false.
	''' </summary>
	Dim C_Sede As Double
	Dim C_SedeAmm As Double
	Dim da As New SqlDataAdapter
	Dim ds As New DataSet
	Dim StringaCs As String
	Dim Command As New SqlCommand
	Dim PosStart1 As Double
	Dim PosDgv1 As Double
	''' <summary>
	''' Holds the query text last loaded into DataGrid1.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	''' <summary>
	''' Set by the validation steps in Command2_Click and Registra; when it is true after Registra,
	''' the form is not cleared, so the user can correct the input.
	''' </summary>
	Dim Errore_Dati As Boolean

	''' <summary>
	''' Rebuilds the grid of open balances: debito sums prelievi minus depositi in the original
	''' currency and debitoEuro does the same in euro, grouped per account, project, currency and
	''' office pair. Called at load and after every posting, so a group that a payment brings to
	''' zero drops out of the list.
	''' </summary>
	Private Sub Ridimensiona()
		' Errors are ignored for the whole routine, so a failing step is skipped without a message
		' and the later steps still run.
		On Error Resume Next
		sql = " select nomeconto,"
		sql = sql & vbCrLf & " progetti.titolobreve as Progetto,"
		sql = sql & vbCrLf & " valute.descrizione,"
		sql = sql & vbCrLf & " sum (importoprelievi-Importodepositi) as debito,"
		sql = sql & vbCrLf & " sum (europrelievi-eurodepositi) as debitoEuro, "
		sql = sql & vbCrLf & " E.città as Branch,"
		sql = sql & vbCrLf & " EE.città as Field,"
		sql = sql & vbCrLf & " conti.idconto,"
        sql = sql & vbCrLf & " idprogettorendiconto,"
        sql = sql & vbCrLf & " idsedecompetenza,"
        sql = sql & vbCrLf & " idsedeamm"
        sql = sql & vbCrLf & " from"
		sql = sql & vbCrLf & " partitadoppia inner join conti on conti.idconto=partitadoppia.idconto"
		sql = sql & vbCrLf & " inner join valute on valute.id=partitadoppia.idvaluta"
		sql = sql & vbCrLf & " inner join progetti on progetti.id=partitadoppia.idprogettorendiconto"
		sql = sql & vbCrLf & " inner join elencosedi E on E.idsede=partitadoppia.idsedecompetenza"
		sql = sql & vbCrLf & " inner join elencosedi EE on EE.idsede=partitadoppia.idsedeamm"
		sql = sql & vbCrLf & " where "
		' Only accounts whose idprogetto is 10000001 are listed, the same value RegistraPrimaNota
		' writes into idprogetto for both of its rows.
		sql = sql & vbCrLf & " conti.idprogetto = " & 10000001 & "  "
		' The account filter is one parenthesised OR list: the first condition opens "and (" and
		' every later one, found by searching for that marker, adds OR. Example: configured
		' accounts 5 and 7 plus a table row 9 give "and ( conti.idconto = 5 OR conti.idconto = 7
		' OR conti.idconto = 9".
		If IsNt(F_ContoIrpefLoco) = False Then
			sql = sql & vbCrLf & " and (conti.idconto = " & F_ContoIrpefLoco()
		End If

		If IsNt(Id_ContoOneriLocali()) = False Then
			If InStr(1, sql, " and (") <> 0 Then
				sql = sql & vbCrLf & " OR "
            Else
                sql = sql & vbCrLf & " and ( "
            End If
            sql = sql & vbCrLf & "  conti.idconto = " & Id_ContoOneriLocali()

        End If
		' Each non-empty idconto in BustePagaLocoLocalCharges joins the same OR list, so adding a
		' row to that table makes its account appear here and in DCIrpef (see CaricaConti).
		Stringa = "select * from BustePagaLocoLocalCharges"
		Dim TestRs As New ADODB.Recordset
		TestRs.Open(Stringa, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		Do While TestRs.EOF = False
			If IsNt(TestRs.Fields("idconto")) = False Then
				If InStr(1, sql, " and (") <> 0 Then
					sql = sql & vbCrLf & " OR "
                Else
                    sql = sql & vbCrLf & " and ( "
                End If
                sql = sql & vbCrLf & "  conti.idconto = " & TestRs.Fields("idconto").Value

            End If
			TestRs.MoveNext()
		Loop
		TestRs.Close()
		TestRs = Nothing
		' Closes the OR list opened by the first account condition.
		sql = sql & vbCrLf & ")"
		sql = sql & vbCrLf & " group by"
		sql = sql & vbCrLf & " progetti.titolobreve,"
		sql = sql & vbCrLf & " valute.descrizione,"
		sql = sql & vbCrLf & " nomeconto,"
		sql = sql & vbCrLf & " E.città ,"
		sql = sql & vbCrLf & " EE.città,"
		sql = sql & vbCrLf & " conti.idconto,"
		sql = sql & vbCrLf & " idprogettorendiconto,"
		sql = sql & vbCrLf & " idsedecompetenza,"
		sql = sql & vbCrLf & " idsedeamm"
		' Keeps a group when either its currency balance or its euro balance is not zero.
		sql = sql & vbCrLf & " having (sum (importoprelievi-Importodepositi) <>0 "
		sql = sql & vbCrLf & " or sum (europrelievi-eurodepositi)<>0) "
		sql = sql & vbCrLf & " order by"
		sql = sql & vbCrLf & " nomeconto,progetti.titolobreve,"
		sql = sql & vbCrLf & " valute.descrizione"
        Apri_Cs()

        ' The result is loaded from a new command on the cs connection opened by Apri_Cs, not on
        ' the ADO connection cn that the rest of the form uses.
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText

        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)

        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(Elenco, vbNullString)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs

        If DataGrid1.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid1.Columns
                ' Each column gets an auto-filter header cell, so users can filter the balance
                ' list by column value.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next
        End If

        DataGrid1.AutoResizeColumns()
        DataGrid1.AutoResizeRows()
        DataGrid1.Refresh()

        ' The grid is set to editable only while it is bound and styled; afterwards both the grid
        ' and every column are read-only.
        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns.Item(i).ReadOnly = True
        Next
        ' Widths and formats depend on the select order: 0 account name, 1 project, 2 currency, 3
        ' and 4 the two balances, 5 and 6 the two offices.
        DataGrid1.Columns.Item(0).Width = 360
        DataGrid1.Columns.Item(1).Width = 250
        DataGrid1.Columns.Item(2).Width = 60
		For i = 3 To 4
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
			DataGrid1.Columns(i).Width = 88
			DataGrid1.Columns(i).DefaultCellStyle.Alignment =
			DataGridViewContentAlignment.MiddleRight
		Next
		DataGrid1.Columns.Item(5).Width = 140
		DataGrid1.Columns.Item(6).Width = 140

		' Columns from 7 onward hold the ids. They are hidden but stay in the grid, because
		' DataGrid1_DblClick reads them by name; renaming them in the select breaks row selection.
		For i = 7 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns.Item(i).Visible = False
		Next
	End Sub
	''' <summary>
	''' Converts an amount to euro at the rate valid on the date in DataPagamento, for the currency
	''' named in DataCombo3. Returns 0 when the amount is empty or no rate row matches. F_UsaUic
	''' decides which rate table is read.
	''' </summary>
	Private Function Cambio(ByRef importo As Decimal) As Decimal
		Cambio = 0
		If IsNt(importo) Then Exit Function
		Dim conta As Decimal
		Dim d As Date
		' Rebuilding the date from year, month and day drops any time part before it is compared
		' with the rate period.
		d = DateSerial(Year(DataPagamento.Text), Month(DataPagamento.Text), _
		Day(DataPagamento.Text))
		sql = "select * from   "

		If F_UsaUic() Then
			sql = sql & vbCrLf & " CambiUIC  "
		Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If

		sql = sql & vbCrLf & " where ("
		' Both ends of the rate period are inclusive: the row matches when inizio is on or before
		' the date and fine is on or after it.
		sql = sql & vbCrLf & " (inizio <" & StringaData(d)
		sql = sql & vbCrLf & " or inizio = " & StringaData(d) & ")"
		sql = sql & vbCrLf & " and  "
		sql = sql & vbCrLf & " (fine >" & StringaData(d)
		sql = sql & vbCrLf & " or fine = " & StringaData(d) & ")"
		sql = sql & vbCrLf & ") AND "
		sql = sql & vbCrLf & " ("
		' isovaluta is compared with the combo's displayed text, with quotes doubled so the text
		' cannot end the SQL string.
		sql = sql & vbCrLf & " isovaluta like '" & Replace(DataCombo3.Text, "'", "''")
		sql = sql & "' )"
        ' The recordset is opened before On Error Resume Next, so a failure here reaches the
        ' caller; errors after it are ignored.
        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        On Error Resume Next
		If rrcd30.EOF Or rrcd30.BOF Then
			Cambio = 0
		Else
			If IsDBNull(rrcd30.Fields("Tasso").Value) = False Then
				' Scaling by one million and rounding keeps the rate to six decimals as whole
				' millionths, e.g. Tasso 1.234567891 becomes 1234568.
				conta = System.Math.Round(rrcd30.Fields("Tasso").Value * 1000000)
			End If
			' conta keeps its default of 0 when Tasso is null, and this IsNt test decides whether
			' the division runs.
			If IsNt(conta) Then
				Cambio = 0
			Else
				' Dividing by the scaled rate and multiplying by one million undoes the scaling:
				' 100 at Tasso 1.25 gives conta 1250000, then 100 / 1250000 * 1000000 = 80.00,
				' rounded to cents.
				Cambio = System.Math.Round(((importo + 0) / conta) * 1000000, 2)
			End If
		End If
		rrcd30.Close()
	End Function
		''' <summary>
		''' Adds one row for the charge account to the work table InserimentoProgetto plus the PC
		''' name. The row carries the transaction number that RegistraPrimaNota has just put in
		''' N_Pagamento, so this must run after it. The filtered select only opens the recordset for
		''' AddNew; rows it matches are not changed.
		''' </summary>
		Private Sub SalvaRigaOneri()
		NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
		sql = "select * from " & NomeTabella & " where numerotransazione  = " & N_Pagamento.Text & " and idsede = " & Id_SedeGlobale
		sql = sql & vbCrLf & " and idconto = " & C_Irpef
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
		With rrcd1
			.AddNew()
			.Fields("IdSedeAmm").Value = C_SedeAmm
			.Fields("numerotransazione").Value = N_Pagamento.Text
			.Fields("idsede").Value = Id_SedeGlobale
			.Fields("NumeroTransazioneTemp").Value = ""
			.Fields("dataTransazione").Value = DataPagamento.Text
			.Fields("datareport").Value = DataPagamento.Text
			.Fields("idconto").Value = C_Irpef
			.Fields("idContatto").Value = 0
			.Fields("IdValuta").Value = C_valutaPagamento
			' Foreign currency: a positive amount goes to importodepositi, with its Cambio value
			' in eurodepositi. Zero or negative goes to the withdrawal columns with the sign
			' flipped, e.g. -40 gives importoprelievi 40 and europrelievi Cambio(-40) * -1.
			If C_valutaPagamento > 1001 Then
				' Acconti.Text is compared with a number, so Visual Basic converts the text using
				' the current culture's decimal separator.
				If Acconti.Text > 0 Then
					.Fields("importodepositi").Value = Acconti.Text

                    .Fields("eurodepositi").Value = Cambio(Acconti.Text + 0)
                    .Fields("importoprelievi").Value = 0
					.Fields("europrelievi").Value = 0
				Else

                    .Fields("eurodepositi").Value = 0
					.Fields("importodepositi").Value = 0
					.Fields("europrelievi").Value = Cambio(Acconti.Text + 0) * -1
                    .Fields("importoprelievi").Value = (Acconti.Text + 0) * -1
				End If
			Else
				' For currency ids up to 1001 only the euro columns are filled: a positive amount
				' becomes eurodepositi and any other amount becomes europrelievi as its negation.
				If Acconti.Text > 0 Then
					.Fields("eurodepositi").Value = Acconti.Text
					.Fields("europrelievi").Value = 0
					.Fields("importoprelievi").Value = 0
					.Fields("importodepositi").Value = 0
				Else
					.Fields("importodepositi").Value = 0
					.Fields("importoprelievi").Value = 0
					.Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = (Acconti.Text + 0) * -1
                End If
			End If
			.Fields("Description").Value = DescrizionePagamento.Text
			.Fields("ref_nr").Value = ""
			.Fields("idprogetto").Value = C_Progetto
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = 0
			.Fields("idsede").Value = Id_SedeGlobale
			.Fields("IdProgettoAdmin").Value = 0
			.Fields("idprogettorendiconto").Value = C_Progetto
			.Fields("IDContoCp").Value = C_contoCp
			' IdGruppo comes from Conto_Collegato applied to the charge account set above.
			.Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
			.Fields("IDContattoCp").Value = 0
			.Fields("IdSedeCompetenza").Value = C_Sede
			.Fields("IdSedeAmm").Value = C_SedeAmm
			.Update()
			.Close()
		End With
	End Sub
    ''' <summary>
    ''' Selecting the whole amount on entry lets a new value replace it as it is typed.
    ''' </summary>
    Private Sub Acconti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Acconti.Enter
        With Acconti
            .SelectionStart = 0
            .SelectionLength = Len(Acconti.Text)
        End With
    End Sub
    ''' <summary>
    ''' Return with numeric text passes the value through ControllaVirgola, shows it with two
    ''' decimals and moves focus to the save button Command2. Non-numeric text is replaced by zero
    ''' and focus stays in the field.
    ''' </summary>
    Private Sub Acconti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Acconti.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            If IsNumeric(Acconti.Text) = True Then
                ImportoConVirgola = Acconti.Text
                ControllaVirgola(ImportoConVirgola)
                Acconti.Text = FormatNumber(ImportoConVirgola, 2)
                Command2.Focus()
            Else
                Acconti.Text = FormatNumber(0, 2)
            End If
        End If
        ' The key is written back unchanged; Handled would only be set for a zero code, which no
        ' branch here produces.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	''' <summary>
	''' A committed account choice is stored in C_Irpef and the flow moves on to the office combo;
	''' an empty selection changes nothing.
	''' </summary>
	Private Sub DCIrpef_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCIrpef.SelectionChangeCommitted
		If DCIrpef.SelectedValue Is Nothing Then
			Exit Sub
		End If
		c_Irpef = CDbl(DCIrpef.SelectedValue)
		dcIrpef.Text = dcIrpef.GetItemText(dcIrpef.SelectedItem)
		ComboSede.Focus()
	End Sub
	Private Sub DCIrpef_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef.Enter
        With DCIrpef
            DCIrpef.Select(0, Len(DCIrpef.Text))
        End With
    End Sub
    ''' <summary>
    ''' Return or Tab moves on only once an account is set, so the user cannot skip past an empty
    ''' charge account with the keyboard.
    ''' </summary>
    Private Sub DCIrpef_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIrpef.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            If IsNt(C_Irpef) = False Then
                ComboSede.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The counterpart account feeds the second ledger row; focus stays on the combo until a
    ''' non-empty value is chosen.
    ''' </summary>
    Private Sub DCBanca_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBanca.SelectionChangeCommitted
        If Me.DCBanca.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_contoCp = CInt(Me.DCBanca.SelectedValue)
        DCBanca.Text = DCBanca.GetItemText(DCBanca.SelectedItem)
        If IsNt(C_contoCp) Then
            DCBanca.Focus()
        Else
            DescrizionePagamento.Focus()
        End If
    End Sub
    Private Sub DCBanca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBanca.Enter
        With DCBanca
            DCBanca.Select(0, Len(DCBanca.Text))
        End With
    End Sub
    Private Sub DCBanca_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            If IsNt(C_contoCp) = False Then
                DescrizionePagamento.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' When administering offices are not used separately, the administering office is copied from
    ''' the office. Focus then goes to DCBanca if no counterpart account is set yet, otherwise to
    ''' the description.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If Me.ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Sede = CDbl(Me.ComboSede.SelectedValue)
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNt(C_Sede) Then
        Else
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                C_SedeAmm = C_Sede
                If IsNt(C_contoCp) Then
                    DCBanca.Focus()
                Else
                    DescrizionePagamento.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' For project ids above 10000001 the office is taken from the project and the combo is
    ''' highlighted and disabled, then focus jumps ahead. For other projects the combo is re-enabled
    ''' and defaults to Id_SedeGlobale when empty.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        If IsDBNull(C_Sede) Then
            C_Sede = 0
        End If
        If IsNt(C_Progetto) = False Then
            If C_Progetto > 10000001 Then
                C_Sede = Sede_progetto(C_Progetto)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                ComboSede.Enabled = False
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    C_SedeAmm = C_Sede
                    DCBanca.Focus()
                End If
                Exit Sub
            End If
            If IsNt(C_Sede) Then
                C_Sede = Id_SedeGlobale
            End If
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
            ComboSede.Enabled = True
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        End If
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        With ComboSede
            ComboSede.Select(0, Len(ComboSede.Text))
        End With
    End Sub
    ''' <summary>
    ''' Same forward step as the selection handler, triggered by Return on a value already held in
    ''' C_Sede.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Then
            If IsNt(C_Sede) = False Then
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    C_SedeAmm = C_Sede
                    If IsNt(C_contoCp) Then
                        DCBanca.Focus()
                    Else
                        DescrizionePagamento.Focus()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the administering office and moves to DCBanca or the description, depending on
    ''' whether a counterpart account is already set.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If Me.ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeAmm = CDbl(Me.ComboSedeAmm.SelectedValue)
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If IsNt(C_SedeAmm) Then
        Else
            If IsNt(C_contoCp) Then
                DCBanca.Focus()
            Else
                DescrizionePagamento.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' An empty administering office defaults to Id_SedeGlobale on entry, so the combo never opens
    ''' blank.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNt(C_SedeAmm) Then
            C_SedeAmm = Id_SedeGlobale
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
        With ComboSedeAmm
            ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
        End With
    End Sub
    ''' <summary>
    ''' Unlike the selection handler, Return here always goes to DCBanca, even when a counterpart
    ''' account is already set.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Then
            If IsNt(C_SedeAmm) = False Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
                DCBanca.Focus()
            End If
        End If
    End Sub
	''' <summary>
	''' Checks the inputs in a fixed order and stops at the first gap, focusing the control to fill
	''' and restoring the cursor. A missing Id_SedeGlobale is reloaded through IdSedeGlobal instead
	''' of stopping the save. On success the form is cleared and focus returns to the project combo;
	''' on any error flag the entries stay for correction.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Cursor = System.Windows.Forms.Cursors.AppStarting
		Errore_Dati = False
		If IsDate(DataPagamento.Text) = False Or IsNt(DataPagamento) Then
			MsgBox(S_WrongDate)
			DataPagamento.Focus()
			Errore_Dati = True
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		
		If IsDate(DataPagamento.Text) = False Or IsNt(DataPagamento) Then
			MsgBox(S_WrongDate)
			DataPagamento.Focus()
			Errore_Dati = True
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		
		If IsNt(Acconti) = False And IsNt(C_contoCp) Then
			Errore_Dati = True
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		If IsNt(C_valutaPagamento) Then
			DataCombo3.Focus()
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		If IsNt(C_Progetto) Then
			DcProgetto.Focus()
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		If IsNt(Id_SedeGlobale) Then
			IdSedeGlobal()
		End If
		If IsNt(C_contoCp) Then
			DCBanca.Focus()
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		If IsNt(DescrizionePagamento.Text) Then
			DescrizionePagamento.Focus()
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		If IsDate(DataPagamento.Text) = False Or IsNt(DataPagamento) Then
			DataPagamento.Focus()
			Exit Sub
		End If
		' ControllaDate gets the payment date as both bounds, along with the project and the
		' global office; a rejection stops the save with a critical message.
		If ControllaDate(CDate(DataPagamento.Text), CDate(DataPagamento.Text), C_Progetto, Id_SedeGlobale) = False Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		Errore = False
		Errore_Dati = False
		Registra()
		Cursor = System.Windows.Forms.Cursors.Default
		If Errore Then Exit Sub
		If Errore_Dati Then Exit Sub
		Azzera()
		DcProgetto.Enabled = True
		DcProgetto.Focus()
		Close_rrcd()
	End Sub
	''' <summary>
	''' Recordsets are closed before the form closes.
	''' </summary>
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		Close_rrcd()
		Me.Close()

	End Sub
	''' <summary>
	''' A committed currency enables the amount field, which is the next step in the flow.
	''' </summary>
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
		If Me.DataCombo3.SelectedValue Is Nothing Then
			Exit Sub
			
		End If
		C_valutaPagamento = CDbl(Me.DataCombo3.SelectedValue)
		DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
		If IsNt(C_valutaPagamento) = False Then
			Acconti.Enabled = True
			Acconti.Focus()
		Else
			DataCombo3.Focus()
		End If
	End Sub
	Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Then
			If IsNt(C_valutaPagamento) = False Then
				Acconti.Enabled = True
				Acconti.Focus()
			Else
				DataCombo3.Focus()
			End If
		End If
	End Sub

    ''' <summary>
    ''' The hidden id columns of the current row become the form state, and CaricaDebitoOneri then
    ''' fills the fields with that group's balance. If the row has no idconto, the earlier state is
    ''' kept and the checks below use it.
    ''' </summary>
    Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idconto").Value) = False Then
            C_Irpef = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idconto").Value
            C_Progetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idprogettorendiconto").Value
            C_Sede = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("IdSedeCompetenza").Value
            C_SedeAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("IdSedeAmm").Value
        End If
        If IsNt(C_Irpef) Then Exit Sub
		If IsNt(C_Progetto) Then Exit Sub
		CaricaDebitoOneri()
		DataPagamento.Focus()
	End Sub
    ''' <summary>
    ''' Select-all on entry, the same as the amount field.
    ''' </summary>
    Private Sub DataPagamento_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataPagamento.Enter
        With DataPagamento
            .SelectionStart = 0
            .SelectionLength = Len(DataPagamento.Text)
        End With
    End Sub
    ''' <summary>
    ''' On Return or Tab, Formatta_data normalises the text. An invalid date keeps focus here, and a
    ''' date ControllaDate rejects stops the flow. A date outside the project's validity
    ''' (DataValiditaProgetto) only warns, and focus still moves on to the charge account.
    ''' </summary>
    Private Sub DataPagamento_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataPagamento.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            Dim testo As String
            testo = DataPagamento.Text
            Dim Valido As Boolean
            Formatta_data(testo, Valido)
            If Valido = False Then 'per prima data
                With DataPagamento
                    .SelectionStart = 0
                    .SelectionLength = Len(DataPagamento.Text)
                End With
                DataPagamento.Focus()
                Exit Sub
            Else
                DataPagamento.Text = testo
            End If
            If ControllaDate(CDate(DataPagamento.Text), CDate(DataPagamento.Text), C_Progetto, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Exit Sub
            End If
            If DataValiditaProgetto(CDate(DataPagamento.Text), C_Progetto) = False Then
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)
            End If
            DCIrpef.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Choosing a project reloads both account combos, takes the office from the project and copies
    ''' it to the administering office only when that one is empty, so an administering office
    ''' chosen earlier survives a project change.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_Progetto = DcProgetto.SelectedValue
            DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
            If IsNt(C_Progetto) = False Then
                CaricaConti()
                Cursor = System.Windows.Forms.Cursors.AppStarting
                C_Sede = Sede_progetto(C_Progetto)
                If IsNt(C_Sede) = False Then
                    If IsNt(C_SedeAmm) Then
                        C_SedeAmm = C_Sede
                    End If
                End If

                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                Cursor = System.Windows.Forms.Cursors.Default
                DataPagamento.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keyboard twin of the selection handler, acting on the project already held in C_Progetto.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            If IsNt(C_Progetto) = False Then
                CaricaConti()
                Cursor = System.Windows.Forms.Cursors.AppStarting
                C_Sede = Sede_progetto(C_Progetto)
                If IsNt(C_Sede) = False Then
                    If IsNt(C_SedeAmm) Then
                        C_SedeAmm = C_Sede
                    End If
                End If
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                Cursor = System.Windows.Forms.Cursors.Default
                DataPagamento.Focus()


            End If
        End If
    End Sub
	''' <summary>
	''' The default description is written every time focus enters, so text typed earlier is
	''' replaced if the user leaves the field and comes back.
	''' </summary>
	Private Sub DescrizionePagamento_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrizionePagamento.Enter

        DescrizionePagamento.Text = "Pagamento Oneri Locali"
		DescrizionePagamento.SelectionStart = 0
		DescrizionePagamento.SelectionLength = Len(Me.DescrizionePagamento.Text)
	End Sub
	''' <summary>
	''' Return or Tab moves on to the currency combo, the next step in the flow.
	''' </summary>
	Private Sub DescrizionePagamento_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescrizionePagamento.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
			DataCombo3.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Load-time setup: translates the labels, makes sure the per-PC work table exists, fills the
	''' currency, office and project combos and builds the grid. The form closes at once when no
	''' local-charge account is configured.
	''' </summary>
	Private Sub AggiornaDati()
        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormGestioneBustePagaLocoPagOneriLocali()
		NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
		' The work table is created only when missing; IdSedeAmm is not nullable and defaults to
		' the current Id_SedeGlobale value written into the statement.
		If VerificaEsisteTabella(NomeTabella) = False Then
			sql = "CREATE TABLE [" & NomeTabella & "] ("
			sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
			sql = sql & vbCrLf & "  [NumeroTransazioneTemp] [nvarchar] (50)  NULL ,"
			sql = sql & vbCrLf & "  [NumeroTransazione] [int] NULL ,"
			sql = sql & vbCrLf & "  [DataTransazione] [datetime] NULL ,"
			sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
			sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
			sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
			sql = sql & vbCrLf & "  [ImportoDepositi] [money] NULL ,"
			sql = sql & vbCrLf & "  [ImportoPrelievi] [money] NULL ,"
			sql = sql & vbCrLf & "  [Description] [nvarchar] (60)  NULL ,"
			sql = sql & vbCrLf & "  [Ref_Nr] [nvarchar] (50)  NULL ,"
			sql = sql & vbCrLf & "  [EuroDepositi] [money] NULL ,"
			sql = sql & vbCrLf & "  [EuroPrelievi] [money] NULL ,"
			sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
			sql = sql & vbCrLf & "  [DataReport] [datetime] NULL ,"
			sql = sql & vbCrLf & "  [Spunta] [smallint] NULL ,"
			sql = sql & vbCrLf & "  [Correzione] [smallint] NULL ,"
			sql = sql & vbCrLf & "  [Definito] [smallint] NULL ,"
			sql = sql & vbCrLf & "  [IdSede] [int] NULL ,"
			sql = sql & vbCrLf & "  [IdProgettoAdmin] [int] NULL ,"
			sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
			sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
			sql = sql & vbCrLf & "  [IDContoCp] [int] NULL ,"
			sql = sql & vbCrLf & "  [IDContattoCp] [int] NULL ,"
			sql = sql & vbCrLf & "  [NumeroFattura] [int] NULL ,"
			sql = sql & vbCrLf & "  [NumeroFatturaAcquisto] [nvarchar] (15)  NULL ,"
			sql = sql & vbCrLf & "  [DataFattura] [datetime] NULL ,"
			sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
			sql = sql & vbCrLf & "  [idsedelocale] [int] NULL"
			sql = sql & vbCrLf & ",  [IdSedeAmm] [int] not NULL default " & Id_SedeGlobale
			sql = sql & vbCrLf & ", [Badge] nvarchar(20) NULL"
			sql = sql & vbCrLf & ") "
			cn.Execute(sql)
			Cursor = System.Windows.Forms.Cursors.Default
        End If
        ' The three ALTERs run on every load with errors ignored: on a table that already has the
        ' column the statement fails and is skipped, and an older table gains the column.
        On Error Resume Next
        sql = "alter TABLE [" & NomeTabella & "] add "
        sql = sql & vbCrLf & "   [idsedelocale] [int] NULL"
        cn.Execute(sql)
        sql = "alter TABLE [" & NomeTabella & "] add "
        sql = sql & vbCrLf & "   [IdSedeAmm] [int] NULL"
        cn.Execute(sql)
        sql = "alter TABLE [" & NomeTabella & "] add "
        sql = sql & vbCrLf & "   [Badge] nvarchar(20) NULL"

        cn.Execute(sql)
        Call CaricaCB(DataCombo3, StringaCaricaValute(Id_SedeGlobale), "descrizione", "id")
        sql = "SELECT  "
		sql = sql & vbCrLf & " Idsede, "
		sql = sql & vbCrLf & " città "
		sql = sql & vbCrLf & " From elencosedi "
		sql = sql & vbCrLf & " ORDER BY città"

		' Both offices start at the global office before their combos are filled, so the text
		' lookups below have a value to show.
		C_Sede = Id_SedeGlobale
		C_SedeAmm = Id_SedeGlobale
		Call CaricaCB(ComboSede, sql, "Città", "idsede")
		Call CaricaCB(ComboSedeAmm, sql, "Città", "idsede")
		ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		Call Ridimensiona()
		' The default charge account; with none configured the form closes at once after the
		' warning.
		C_Irpef = Id_ContoOneriLocali()
		If IsNt(C_Irpef) Then
			MsgBox(S_WarnAccMissing)
			Me.Close()
			Exit Sub
		End If
		sql = "SELECT ID, TitoloBreve,Description, Type From progetti ORDER BY titolobreve"
		Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
		CaricaConti()
		' Azzera clears the entry fields, so the form starts with an empty amount and transaction
		' number.
		Azzera()
		Errore_Dati = False
	End Sub
	''' <summary>
	''' Loads the open balance of the single group given by the charge account, project, office and
	''' administering office into the entry fields. Rows are grouped per currency and sorted by
	''' idvaluta descending, and only the first is read, so the highest currency id wins when the
	''' group holds several currencies.
	''' </summary>
	Private Sub CaricaDebitoOneri()
		If IsNt(C_Irpef) Then Exit Sub
		If IsNt(C_Progetto) Then Exit Sub
		sql = "Select"
		sql = sql & vbCrLf & " sum (importoprelievi-Importodepositi) as debito,"
		sql = sql & vbCrLf & " sum (europrelievi-eurodepositi) as debitoEuro,"
		sql = sql & vbCrLf & " idconto,"
		sql = sql & vbCrLf & " idprogettorendiconto,"
        sql = sql & vbCrLf & " idsedecompetenza,"
        sql = sql & vbCrLf & " idsedeamm,"
		sql = sql & vbCrLf & " idvaluta"


		sql = sql & vbCrLf & " from"
		sql = sql & vbCrLf & " partitadoppia"
		sql = sql & vbCrLf & " inner join elencosedi E on E.idsede=partitadoppia.idsedecompetenza"
		sql = sql & vbCrLf & " inner join elencosedi EE on EE.idsede=partitadoppia.idsedeamm"
        sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " idconto = " & C_Irpef
		sql = sql & vbCrLf & " and idprogettorendiconto = " & C_Progetto
		sql = sql & vbCrLf & " and idsedecompetenza = " & C_Sede
		sql = sql & vbCrLf & " and idsedeamm = " & C_SedeAmm

		sql = sql & vbCrLf & " group by"
		sql = sql & vbCrLf & " idconto,"
		sql = sql & vbCrLf & " idprogettorendiconto,"
		sql = sql & vbCrLf & " idsedecompetenza,"
        sql = sql & vbCrLf & " idsedeamm,"
		sql = sql & vbCrLf & " idvaluta"
		sql = sql & vbCrLf & " order by"
		sql = sql & vbCrLf & " idvaluta desc"
        Close_rrcd()
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcd0.EOF = False Then
			' When the currency balance is empty the euro balance is used, with currency 1001; the
			' row's IdValuta is assigned again further down, so the final currency is always that
			' row's.
			If IsNt(rrcd0.Fields("Debito")) = False Then
				If IsNt(rrcd0.Fields("IdValuta")) Then
				Else
					C_valutaPagamento = rrcd0.Fields("IdValuta").Value
				End If
				' The balance is prelievi minus depositi, and a payment posts the amount as a
				' deposit on the charge account. Paying the shown 200 adds a 200 deposit, the sum
				' falls to 0, and the group leaves the grid after the refresh.
				Acconti.Text = FormatNumber(rrcd0.Fields("Debito").Value, 2)
			ElseIf IsNt(rrcd0.Fields("debitoeuro")) = False Then
				C_valutaPagamento = 1001
				Acconti.Text = rrcd0.Fields("debitoeuro").Value
			End If
			If IsNt(rrcd0.Fields("idprogettorendiconto")) = False Then
				C_Progetto = rrcd0.Fields("idprogettorendiconto").Value
			End If
			C_Irpef = rrcd0.Fields("idconto").Value
			' Project ids above 10000001 take their office from the project, the same rule
			' ComboSede_Enter applies; otherwise the row's office is used.
			If C_Progetto > 10000001 Then
				C_Sede = Sede_progetto(C_Progetto)
				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
				ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
			Else
				C_Sede = rrcd0.Fields("IdSedeCompetenza").Value
			End If
            C_SedeAmm = rrcd0.Fields("IdSedeAmm").Value
            C_valutaPagamento = rrcd0.Fields("IdValuta").Value
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "Id", C_Progetto)
            DCIrpef.Text = CaricaValore("Conti", "Nomeconto", "Idconto", C_Irpef)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_valutaPagamento)
        End If
		Close_rrcd()
	End Sub
    ''' <summary>
    ''' The window title is set from F_Versione before the data setup runs.
    ''' </summary>
    Private Sub GestioneBustePagaLocoPagOneriLocali_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Errore_Dati = False
		Me.Text = F_Versione()
		AggiornaDati()
	End Sub
	''' <summary>
	''' Errors are ignored while N_transizione is reset and Back_Form is called as the form closes.
	''' </summary>
	Private Sub GestioneBustePagaLocoPagOneriLocali_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		 On Error Resume Next
		N_transizione = 0
		Back_Form()
	End Sub
	''' <summary>
	''' Repeats the core checks and then runs the two writes in order. RegistraPrimaNota must come
	''' first, because it sets N_Pagamento, the number SalvaRigaOneri stores. Missing project or
	''' account shows S_WrongData and sets Errore_Dati.
	''' </summary>
	Private Sub Registra()
		Errore_Dati = False
		Errore = False
		If IsNt(Acconti) = False And IsNt(C_contoCp) Then
			'e una banca
			Errore_Dati = True
			Exit Sub
		End If
		If IsDate(DataPagamento.Text) = False Then
			MsgBox(S_WrongDate)
			DataPagamento.Focus()
			Errore_Dati = True
			Exit Sub
		End If
		If IsNt(C_Irpef) Then
			Errore_Dati = True
			Exit Sub
		End If

		If IsNt(C_valutaPagamento) Or IsNt(C_Irpef) Then
			Errore_Dati = True
			Exit Sub
		End If
        If IsNt(C_Progetto) Then GoTo SalvaErrore
        If IsNt(C_Irpef) Then GoTo SalvaErrore
        Call RegistraPrimaNota()
		Call SalvaRigaOneri()
		Exit Sub
SalvaErrore:
		MsgBox(S_WrongData)
		Errore_Dati = True
	End Sub

	''' <summary>
	''' Clears only the visible entry fields; the final amount text is "0,00". C_valutaPagamento,
	''' the accounts and the offices keep their values, so the next payment starts from the previous
	''' choices.
	''' </summary>
	Private Sub Azzera()
		Errore_Dati = False
		DataCombo3.Text = ""
		Acconti.Text = "0"
		Acconti.Text = "0"

		N_Pagamento.Text = ""

		Acconti.Text = "0,00"
	End Sub
	''' <summary>
	''' Fills the two account combos once a project is set. DCBanca gets the accounts selected by
	''' StringaFinCashLoco, minus those whose IdChiave ends in ".0". DCIrpef gets the same account
	''' list Ridimensiona uses, minus accounts whose contoreport ends in ".0".
	''' </summary>
	Private Sub CaricaConti()
		If IsNt(C_Progetto) = True Then Exit Sub
		On Error Resume Next
		Stringa = "%.0"
		sql = "select conti.idconto, "
		sql = sql & vbCrLf & " conti.NomeConto"
		sql = sql & vbCrLf & " from  conti "
		sql = sql & vbCrLf & " where  "
		sql = sql & StringaFinCashLoco()
		sql = sql & vbCrLf & " and not (IdChiave Like '%" & Stringa & "')"
		Call CaricaCB(DCBanca, sql, "NomeConto", "idConto")
		sql = " select * from conti "
		sql = sql & vbCrLf & " where idprogetto = " & 10000001 & "  and not contoreport like '%.0'"
		If IsNt(F_ContoIrpefLoco) = False Then
			sql = sql & vbCrLf & " and (conti.idconto = " & F_ContoIrpefLoco()
		End If
		
		If IsNt(Id_ContoOneriLocali()) = False Then
			If InStr(1, sql, " and (") <> 0 Then
				sql = sql & vbCrLf & " OR "
            Else
                sql = sql & vbCrLf & " and ( "
            End If
            sql = sql & vbCrLf & "  conti.idconto = " & Id_ContoOneriLocali()

        End If
		Stringa = "select * from BustePagaLocoLocalCharges"
		Dim TestRs As New ADODB.Recordset
		TestRs.Open(Stringa, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		Do While TestRs.EOF = False
			If IsNt(TestRs.Fields("idconto")) = False Then
				If InStr(1, sql, " and (") <> 0 Then
					sql = sql & vbCrLf & " OR "
                Else
                    sql = sql & vbCrLf & " and ( "
                End If
				sql = sql & vbCrLf & "  conti.idconto = " & TestRs.Fields("idconto").Value
            End If
			TestRs.MoveNext()
		Loop
		TestRs.Close()
		TestRs = Nothing
		sql = sql & vbCrLf & ")"
		Call CaricaCB(DCIrpef, sql, "NomeConto", "idConto")
	End Sub
	''' <summary>
	''' Posts the payment as two Partitadoppia rows sharing one new transaction number from
	''' AggiornaProgressivoPrimaNota: a deposit on the charge account C_Irpef and a withdrawal of
	''' the same amount on the counterpart C_contoCp. The number is shown in N_Pagamento and in a
	''' message box, and the grid is rebuilt afterwards.
	''' </summary>
	Private Sub RegistraPrimaNota()
		Dim conta As Double
		If IsNt(Acconti) Then
			Close_rrcd()
			Exit Sub
		End If
		If IsNt(C_contoCp) Then
			Close_rrcd()
			Exit Sub
		End If

		TblOutput = "Partitadoppia"
		AggiornaProgressivoPrimaNota(conta)
		N_Pagamento.Text = conta
		MsgBox("Record Nr. " & conta)
		rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		With rrcd4
			.AddNew()
			.Fields("Correzione").Value = 0
			.Fields("IdSedeAmm").Value = C_SedeAmm
			.Fields("IdSedeCompetenza").Value = C_Sede
			.Fields("dataTransazione").Value = DataPagamento.Text
			.Fields("Description").Value = DescrizionePagamento.Text
			.Fields("ref_nr").Value = ""
			.Fields("idconto").Value = C_Irpef
			.Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
			.Fields("idprogetto").Value = 10000001
			.Fields("datareport").Value = DataPagamento.Text
			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = 0
			' For foreign currency the original amount is written with its Cambio euro value;
			' otherwise only the euro column gets the amount.
			If C_valutaPagamento > 1001 Then
				.Fields("importodepositi").Value = Acconti.Text
				.Fields("importoprelievi").Value = 0
				.Fields("europrelievi").Value = 0
				.Fields("eurodepositi").Value = Cambio(Acconti.Text)
			Else
				.Fields("eurodepositi").Value = Acconti.Text
				.Fields("europrelievi").Value = 0
				.Fields("importoprelievi").Value = 0
				.Fields("importodepositi").Value = 0
			End If
			' Any negative value moves to the opposite column as a positive one: an amount of -50
			' in euro first lands in eurodepositi as -50, and the next test turns it into
			' europrelievi 50 with eurodepositi 0.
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

            .Fields("IdValuta").Value = C_valutaPagamento
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = conta


            .Fields("idprogettorendiconto").Value = C_Progetto
            Cn_rcd1Update(rrcd4)

            ' The second row reuses the open recordset and mirrors the first on the counterpart
            ' account, with deposit and withdrawal swapped, so the two rows of one transaction
            ' offset each other.
            .AddNew()
            .Fields("Correzione").Value = 0
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("idprogetto").Value = 10000001
            .Fields("dataTransazione").Value = DataPagamento.Text
            .Fields("Description").Value = DescrizionePagamento.Text
            .Fields("ref_nr").Value = ""
            .Fields("idconto").Value = C_contoCp
            C_IdGruppoC = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IdGruppo").Value = C_IdGruppoC
            .Fields("idContatto").Value = 0
            .Fields("datareport").Value = DataPagamento.Text
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            If C_valutaPagamento > 1001 Then
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = Acconti.Text
                .Fields("europrelievi").Value = Cambio(Acconti.Text)
                .Fields("eurodepositi").Value = 0
            Else
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = Acconti.Text
                .Fields("importoprelievi").Value = 0
                .Fields("importodepositi").Value = 0
            End If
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

            .Fields("IdValuta").Value = C_valutaPagamento
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = conta
            .Fields("idprogettorendiconto").Value = C_Progetto
            ' Errors from the second row's update are ignored, so the grid refresh below still
            ' runs.
            On Error Resume Next
            Cn_rcd1Update(rrcd4)
        End With
L0:
		Close_rrcd()
		Call Ridimensiona()
		Exit Sub
		Resume L0
	End Sub

    ''' <summary>
    ''' Picking a language hides the selector and relabels the form; the labels follow
    ''' Id_LinguaClient, not the text chosen here.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text = "" Then Exit Sub
        ComboLingua.Visible = False
        TraduciFormGestioneBustePagaLocoPagOneriLocali()
    End Sub
    ''' <summary>
    ''' The selector is refilled with three codes on every entry and preset from F_Lingua.
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With
        ComboLingua.Text = F_Lingua("")
        With ComboLingua
            .SelectionStart = 0
            .SelectionLength = 2
        End With
    End Sub
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            If ComboLingua.Text = "" Then Exit Sub
            ComboLingua.Visible = False
            TraduciFormGestioneBustePagaLocoPagOneriLocali()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Sets the label captions from Id_LinguaClient; any code not listed, including IT, falls to
    ''' the Case Else captions.
    ''' </summary>
    Private Sub TraduciFormGestioneBustePagaLocoPagOneriLocali()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Paid"
                Label14.Text = "Currency"
                Label2.Text = "Field"
                Label26.Text = "Amount"
                Label3.Text = "Office"
                Label36.Text = "Local Charges"
                Label38.Text = "Project"
                Label5.Text = "From"
                Label6.Text = "Payment Record Nr."
                Label7.Text = "Date"
                Label8.Text = "Description"
            Case "ES"
                Label1.Text = "Pagado"
                Label14.Text = "Moeda"
                Label2.Text = "Oficina cargado"
                Label26.Text = "Quantia"
                Label3.Text = "Rama"
                Label36.Text = "Taxas locais"
                Label38.Text = "Projeto"
                Label5.Text = "De"
                Label6.Text = "Pagamento Rec. Nº."
                Label7.Text = "Fecha"
                Label8.Text = "Descripción"
            Case "PO"
                Label1.Text = "Pagos"
                Label14.Text = "Divisa"
                Label2.Text = "Filial debitado"
                Label26.Text = "Cantidad"
                Label3.Text = "Oficina"
                Label36.Text = "Cargos locales"
                Label38.Text = "Proyecto"
                Label5.Text = "De"
                Label6.Text = "Rec. de pago. Nro."
                Label7.Text = "Data"
                Label8.Text = "Descrição"
            Case "FR"
                Label1.Text = "Paid"
                Label14.Text = "Devise"
                Label2.Text = "Branche débité"
                Label26.Text = "Montant"
                Label3.Text = "Bureau"
                Label36.Text = "Frais locaux"
                Label38.Text = "Projet"
                Label5.Text = "Depuis"
                Label6.Text = "Rec. de paiement. N°"
                Label7.Text = "Date"
                Label8.Text = "Description"
            Case Else
                Label1.Text = "Pagato"
                Label14.Text = "Valuta"
                Label2.Text = "Field"
                Label26.Text = "Importo"
                Label3.Text = "Office"
                Label36.Text = "Oneri Locali"
                Label38.Text = "Progetto"
                Label5.Text = "Da"
                Label6.Text = "Pagam.Rec. Nr."
                Label7.Text = "Data"
                Label8.Text = "Description"
        End Select
    End Sub
End Class
