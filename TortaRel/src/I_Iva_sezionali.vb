''' <summary>
''' Maintains the IvaSezionale table from a grid form. ridimensiona reads every row through the
''' SqlClient connection cs into the IvaSezionale table and binds it to DataGrid1. All writes go
''' through the ADO connection cn, either with the rrcd0/rrcd1 recordsets or with cn.Execute.
''' Clicking a grid row copies its IdAutonumber into Id_Sezionale and its number, description and
''' area into the text boxes; Command5 then saves through Salvataggio, which overwrites that row or
''' adds a new one. Command1 and Command2 reset the purchase or sales counters of the selected row,
''' Command4 runs a year-end reset over all rows, Command3 deletes an unused row, and Combo2 sets
''' the liquidation period on every row. Most writes end by calling ridimensiona so the grid shows
''' the stored values.
''' </summary>
Friend Class I_Iva_sezionali
	Inherits System.Windows.Forms.Form
	Dim Id_sede As Double
	Dim da As New SqlClient.SqlDataAdapter
	Dim ds As New DataSet
	Dim StringaCs As String
	''' <summary>
	''' Reassigned and disposed on each ridimensiona call; it carries the grid's select query.
	''' </summary>
	Dim Command01 As SqlClient.SqlCommand = cs.CreateCommand
	''' <summary>
	''' PosDgv1 and PosStart1 hold the current row and first visible row saved by Command3_Click;
	''' ridimensiona scrolls back to them after reloading.
	''' </summary>
	Dim PosDgv1 As Int32
	Dim PosStart1 As Int32
	Dim StringaExportDataGrid1 As String
	''' <summary>
	''' Holds the IdAutonumber of the row last clicked in DataGrid1, not the visible register
	''' number. Any handler that resets it sets it to 0, and it is also 0 before any click. With 0,
	''' Salvataggio's lookup finds a row only if one has IdAutonumber 0; otherwise it adds a new
	''' one.
	''' </summary>
	Dim Id_Sezionale As Double   ' Nr.Sezionale
	''' <summary>
	''' Saves the form's fields into IvaSezionale, keyed on Id_Sezionale. A new row gets its
	''' last-purchase and last-sales dates and its liquidation setting copied from the first row by
	''' id, so at least one row must already exist.
	''' </summary>
	Sub Salvataggio()
		'---------------------------------------------------------------------------
		' Abbiamo un nuovo  Sezionale Iva
		'---------------------------------------------------------------------------
		Dim UltimaDataAcquisti As Date
		Dim UltimaDataAcquistiR As Date
		Dim UltimaDataVendite As Date
		Dim UltimaDataVenditeR As Date
		Dim Liquidazione As Double
		Id_sede = 1
		If IsNt(NSezionale) = True Then Exit Sub
		If MsgBox("Sei sicuro?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		'---------------------------------------------------------------------------
		'Ci salviamo I dati che vanno sicuramente conservati
		rrcd1.Open("select * from IvaSezionale order by id", cn, 1, 2)
		rrcd1.MoveFirst()
		UltimaDataAcquisti = rrcd1.Fields("UltimaDataAcquisti").Value
		UltimaDataVendite = rrcd1.Fields("UltimaDatavendite").Value
		UltimaDataAcquistiR = rrcd1.Fields("UltimaDataAcquistiR").Value
		UltimaDataVenditeR = rrcd1.Fields("UltimaDataVenditeR").Value
		Liquidazione = rrcd1.Fields("Liquidazione").Value
		rrcd1.Close()

		'------------------------------------------------------------------------
		' SE TUTTO procede bene LO CREIAMO ORA
		'------------------------------------------------------------------------
		rrcd1.Open("select * from IvaSezionale where idautonumber = " & Id_Sezionale, cn, 1, 2)
		' EOF must be read before AddNew, because after AddNew the recordset sits on the new
		' record and EOF is no longer True.
		Dim NuovoRecord As Boolean = rrcd1.EOF
		' When Id_Sezionale matches an existing IdAutonumber, that row is overwritten rather than
		' added. Editing a register keeps its dates, counters, pages and monthly totals; they are
		' set only for a new row.
		If rrcd1.EOF Then
			rrcd1.AddNew()
		End If
		With rrcd1
			' The visible register number comes from NSezionale.Text, while the row is found by
			' IdAutonumber. An edit can therefore renumber a register.
			.Fields("id").Value = NSezionale.Text
			.Fields("idsede").Value = 1
			If NuovoRecord Then
			.Fields("UltimaDataAcquisti").Value = UltimaDataAcquisti
			.Fields("UltimaDatavendite").Value = UltimaDataVendite
			.Fields("UltimaDataAcquistir").Value = UltimaDataAcquistiR
			.Fields("UltimaDatavenditer").Value = UltimaDataVenditeR
			.Fields("ultimaFatturaAcquisti").Value = 0
			.Fields("Ultimaresoacquisti").Value = 0
			.Fields("ultimaFatturavendite").Value = 0
			.Fields("Ultimaresivendite").Value = 0
			.Fields("ultimoprogressivoAcquisti").Value = 0
			.Fields("Ultimoprogressivovendite").Value = 0
			.Fields("importodefinitivo1").Value = 0
			.Fields("importodefinitivo2").Value = 0
			.Fields("importodefinitivo3").Value = 0
			.Fields("importodefinitivo4").Value = 0
			.Fields("importodefinitivo5").Value = 0
			.Fields("importodefinitivo6").Value = 0
			.Fields("importodefinitivo7").Value = 0
			.Fields("importodefinitivo8").Value = 0
			.Fields("importodefinitivo9").Value = 0
			.Fields("importodefinitivo10").Value = 0
			.Fields("importodefinitivo11").Value = 0
			.Fields("importodefinitivo12").Value = 0
			.Fields("Liquidazione").Value = Liquidazione
			.Fields("importodefinitivoAnno").Value = 0
			.Fields("UltimaPaginaAcquisti").Value = 0
			.Fields("UltimaPaginaVendite").Value = 0
			End If
			.Fields("descrizione").Value = Trim(Descrizione.Text)
			' AreaAttivita exists only if the ALTER in the Load handler succeeded. From here on,
			' errors are skipped, and that also covers Update and the grid refresh.
			On Error Resume Next
			.Fields("AreaAttivita").Value = Trim(AreaAttività.Text)
			.Update()
		End With
		Call Close_rrcd()
		On Error Resume Next
		ridimensiona()
	End Sub

	''' <summary>
	''' Sets the liquidation period for every IvaSezionale row (the UPDATE has no WHERE) and for the
	''' contatorepd row of Id_sedeglobale.
	''' </summary>
	Private Sub Combo2_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectionChangeCommitted
		Dim IndiceSelezionato As Integer
		Dim Liquidazione As Integer
		If MsgBox("Sei sicuro", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		IndiceSelezionato = 0
		IndiceSelezionato = Combo2.SelectedIndex
		' Index 0 is "Mensile" and index 1 is "Trimestrale" in the table built at Load, so they
		' map to 1 and 3. Any other index, such as -1, leaves Liquidazione at 0 and writes 0.
		If IndiceSelezionato = 0 Then Liquidazione = 1
		If IndiceSelezionato = 1 Then Liquidazione = 3
		cn.Execute("Update ivasezionale set liquidazione = " & Liquidazione)
		cn.Execute("Update contatorepd set liquidazione = " & Liquidazione & " where id = " & Id_sedeglobale)
		On Error Resume Next
		ridimensiona()
	End Sub

	''' <summary>
	''' Resets the purchase register of the selected row: invoice and return counters go to 0, and
	''' the last purchase date moves to year end.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		'---------------------------------------------------------------------------------
		' Azzeriamo i contatori acquisti
		'---------------------------------------------------------------------------------
		If IsNt(Id_Sezionale) = True Then
			MsgBox("Selezionare il Sezionale da annullare")
			Exit Sub
		End If
		If MsgBox("Azzero i contatori del Sezionale " & Id_Sezionale & vbCrLf & "Sei sicuro", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		TblInput = " select * from ivasezionale where idautonumber = " & Id_Sezionale
		rrcd0.Open(TblInput, cn, 1, 2)
		If rrcd0.EOF = False Then
			rrcd0.MoveFirst()
			' The date is rebuilt from the year of UltimaDataAcquistir: a value in year Y becomes
			' 31 December of Y. Command4 sets that field to year end as well.
			rrcd0.Fields("UltimaDataAcquisti").Value = DateSerial(Year(rrcd0.Fields("UltimaDataAcquistir").Value), 12, 31)
			rrcd0.Fields("ultimaFatturaAcquisti").Value = 0
			rrcd0.Fields("Ultimaresoacquisti").Value = 0
			rrcd0.Update()
		End If
		Call Close_rrcd()
		On Error Resume Next
		ridimensiona()
	End Sub

	''' <summary>
	''' Same as Command1_Click, but for the sales fields: invoice and return counters go to 0, and
	''' the last sales date becomes 31 December of the year in UltimaDatavenditer.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		'---------------------------------------------------------------------------------
		' Azzeriamo i contatori vendite
		'---------------------------------------------------------------------------------
		If IsNt(Id_Sezionale) = True Then
			MsgBox("Selezionare il Sezionale da annullare")
			Exit Sub
		End If
		If MsgBox("Azzero i contatori del Sezionale " & Id_Sezionale & vbCrLf & "Sei sicuro", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		TblInput = " select * from ivasezionale where idautonumber = " & Id_Sezionale
		rrcd0.Open(TblInput, cn, 1, 2)
		If rrcd0.EOF = False Then
			rrcd0.MoveFirst()
			rrcd0.Fields("UltimaDatavendite").Value = DateSerial(Year(rrcd0.Fields("UltimaDatavenditer").Value), 12, 31)
			rrcd0.Fields("ultimaFatturavendite").Value = 0
			rrcd0.Fields("Ultimaresivendite").Value = 0
			rrcd0.Update()
		End If
		Call Close_rrcd()
		On Error Resume Next
		ridimensiona()
	End Sub

	''' <summary>
	''' Deletion needs the AB_Cancella right. It is refused while any partitadoppia row refers to
	''' this register through sezIva.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		If AbilitazioneUtente.AB_Cancella = False Then
			MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
			Exit Sub
		End If

		If IsNt(Id_Sezionale) = False Then
			If MsgBox("Sei sicuro di voler cancellare ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
			TblInput = "Select * from partitadoppia where sezIva = " & Id_Sezionale
			rrcd1.Open(TblInput, cn, 1, 2)
			If rrcd1.EOF = False Then
				MsgBox("Il sezionale è stato usato, non è possibile cancellarlo")
			Else
				TblInput = "delete from IvaSezionale where idautonumber = " & Id_Sezionale
				cn.Execute(TblInput)
			End If
			Call Close_rrcd()
			On Error Resume Next
			On Error Resume Next
			' The scroll position and current row are saved before ridimensiona rebinds the grid,
			' so the view returns to the same place. With errors skipped, a missing CurrentRow
			' just leaves the old values.
			If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
			PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
			PosDgv1 = DataGrid1.CurrentRow.Index
			On Error Resume Next
			ridimensiona()
			Me.Visible = True
			' Cleared after deletion, so a later save cannot target the removed IdAutonumber and
			' inserts instead.
			Id_Sezionale = 0

		End If
	End Sub

	''' <summary>
	''' Year-end closing over every IvaSezionale row. It carries December's total into the annual
	''' total, zeroes the monthly totals, progressive counters and page numbers, and moves both
	''' definitive dates to 31 December of their own year.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		'---------------------------------------------------------------------------------
		' Azzeriamo tutti campi liquidazione
		'---------------------------------------------------------------------------------
		If MsgBox("Azzero tutti i campi delle liquidazioni mensili," & vbCrLf & "Memorizzo il riporto annuale," & vbCrLf & "Azzero i contatori dei Registri Iva!" & vbCrLf & "Sei sicuro", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		TblInput = " select * from ivasezionale "
		rrcd0.Open(TblInput, cn, 1, 2)
		' Set before the loop, so a failing field write on one row doesn't stop the update and
		' move to the rest.
		On Error Resume Next
		Do While rrcd0.EOF = False
			rrcd0.Fields("UltimaDataAcquistir").Value = DateSerial(Year(rrcd0.Fields("UltimaDataAcquistir").Value), 12, 31)
			rrcd0.Fields("UltimaDatavenditer").Value = DateSerial(Year(rrcd0.Fields("UltimaDatavenditer").Value), 12, 31)
			' This line must come before importodefinitivo12 is zeroed below. Reversed, the annual
			' carry-over would always be 0.
			rrcd0.Fields("importodefinitivoAnno").Value = rrcd0.Fields("importodefinitivo12").Value
			rrcd0.Fields("importodefinitivo1").Value = 0
			rrcd0.Fields("importodefinitivo2").Value = 0
			rrcd0.Fields("importodefinitivo3").Value = 0
			rrcd0.Fields("importodefinitivo4").Value = 0
			rrcd0.Fields("importodefinitivo5").Value = 0
			rrcd0.Fields("importodefinitivo6").Value = 0
			rrcd0.Fields("importodefinitivo7").Value = 0
			rrcd0.Fields("importodefinitivo8").Value = 0
			rrcd0.Fields("importodefinitivo9").Value = 0
			rrcd0.Fields("importodefinitivo10").Value = 0
			rrcd0.Fields("importodefinitivo11").Value = 0
			rrcd0.Fields("importodefinitivo12").Value = 0
			rrcd0.Fields("ultimoprogressivoAcquisti").Value = 0
			rrcd0.Fields("Ultimoprogressivovendite").Value = 0
			rrcd0.Fields("UltimaPaginaAcquisti").Value = 0
			rrcd0.Fields("UltimaPaginaVendite").Value = 0
			rrcd0.Update()
			rrcd0.MoveNext()
		Loop
		Call Close_rrcd()
		On Error Resume Next
		ridimensiona()
	End Sub

	''' <summary>
	''' Saving requires a description. The register number is checked inside Salvataggio.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		'------------------------------------------------------------
		' Controlliche sia tutto inserito
		'------------------------------------------------------------
		If IsNt(Descrizione.Text) = True Then
			MsgBox("Inserire la descrizione")
		Else
			Salvataggio()
		End If
	End Sub

	''' <summary>
	''' Cells are read by the column names of ridimensiona's query. Empty cells leave the matching
	''' text box unchanged, so values from an earlier selection can remain.
	''' </summary>
	Private Sub DataGrid1_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.Click

		If DataGrid1.CurrentRow Is Nothing Then Exit Sub
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) = False Then
			Id_Sezionale = (DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value)
			If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("descrizione").Value) = False Then Descrizione.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("descrizione").Value
			If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("AreaAttivita").Value) = False Then AreaAttività.Text = Trim(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("AreaAttivita").Value)
			If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value) = False Then NSezionale.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value
		End If
	End Sub

	''' <summary>
	''' Selects the whole text on entry, so typing replaces it.
	''' </summary>
	Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
		Descrizione.SelectionStart = 0
		Descrizione.SelectionLength = Len(Descrizione.Text)
	End Sub

	''' <summary>
	''' Enter (13) or Tab (9) moves focus from the description to AreaAttività, and from there to
	''' NSezionale, where Enter saves.
	''' </summary>
	Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNt(Descrizione) = False Then
				AreaAttività.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub AreaAttività_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AreaAttività.Enter
		AreaAttività.SelectionStart = 0
		AreaAttività.SelectionLength = Len(AreaAttività.Text)
	End Sub


	''' <summary>
	''' Second step of the Enter/Tab focus chain, from the activity area to the register number.
	''' </summary>
	Private Sub AreaAttività_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AreaAttività.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNt(AreaAttività) = False Then
				NSezionale.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' Enter or Tab here saves at once, but only when area, description and number are all filled.
	''' Unlike Salvataggio, it matches the row by the register number Id, not by IdAutonumber.
	''' </summary>
	Private Sub NSezionale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NSezionale.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNt(AreaAttività) = True Then Exit Sub
			If IsNt(Descrizione) = True Then Exit Sub
			If IsNt(NSezionale) = False Then
				' Val keeps the leading numeric part, so "12a" looks up Id 12. The id field is
				' still written from the raw text.
				rrcd1.Open("select * from ivasezionale where Id=" & CLng(Val(NSezionale.Text)), cn, 1, 2)
				If rrcd1.EOF Then
					' A row added here gets only id, description and area. Every other column is
					' left to the database defaults, with no dates copied from an existing row.
					rrcd1.AddNew()
				End If
				With rrcd1
					.Fields("id").Value = NSezionale.Text
					.Fields("descrizione").Value = Trim(Descrizione.Text)
					.Fields("AreaAttivita").Value = Trim(AreaAttività.Text)
					.Update()
				End With
				rrcd1.Close()
				' Clearing Id_Sezionale and the boxes means the next Command5 save inserts a new
				' row unless a grid row is clicked first.
				Id_Sezionale = 0
				Descrizione.Text = ""
				NSezionale.Text = ""
				AreaAttività.Text = ""
                On Error Resume Next
                ridimensiona()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub I_Iva_sezionali_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The ALTERs add descrizione and AreaAttivita when missing. When a column already exists,
        ' the error is skipped, so every load runs them harmlessly.
        On Error Resume Next
        ' prova  se il campo esiste
        sql = "alter table Ivasezionale add    descrizione nvarchar(255) not null default 'Sezionale Iva' "
        cn.Execute(sql)
        sql = "alter table Ivasezionale add    AreaAttivita nvarchar(255)  null  "
        cn.Execute(sql)
        Call ridimensiona()
        Combo2.DisplayMember = "Text"
        Combo2.ValueMember = "Id"
        ' The row order fixes the combo indexes read by Combo2_SelectionChangeCommitted: Mensile
        ' at 0 (value 1), Trimestrale at 1 (value 3).
        Dim tabella As New DataTable
        tabella.Columns.Add("Text", GetType(System.String))
        tabella.Columns.Add("Id", GetType(System.Int32))
        tabella.Rows.Add("Mensile", 1)
        tabella.Rows.Add("Trimestrale", 3)
        Combo2.DataSource = tabella
    End Sub
    '----------------------------------------------------------------------------
    ' Ridimensioniamo le dimensioni dell'oggetto in modo omogeneo
    '----------------------------------------------------------------------------
    Private Sub ridimensiona()
        On Error Resume Next
        Apri_Cs()
        ' Column order in this select sets the grid column indexes used below: 0 is idautonumber
        ' (hidden), 1 id, 2 descrizione, 3 AreaAttivita, 4 and 5 the definitive dates, and 6 to 11
        ' the counters and liquidation. A new column in the middle shifts every later index.
        sql = "select "
        sql = sql & vbCrLf & "idautonumber"
        sql = sql & vbCrLf & ",id"
        sql = sql & vbCrLf & ",descrizione "
        sql = sql & vbCrLf & ",AreaAttivita"
        sql = sql & vbCrLf & ", ultimadataacquistir As DataAcquistiDef"
        sql = sql & vbCrLf & ", Ultimadatavenditer as DataVenditeDef"
        sql = sql & vbCrLf & ", UltimaFatturaAcquisti"
        sql = sql & vbCrLf & ", UltimaFatturavendite"
        sql = sql & vbCrLf & ", UltimoProgressivoAcquisti"
        sql = sql & vbCrLf & ", UltimoProgressivoVendite"
        sql = sql & vbCrLf & ", UltimoCorrispVendite"
        sql = sql & vbCrLf & ",IvaSezionale.liquidazione "
        sql = sql & vbCrLf & "from IvaSezionale   "
        sql = sql & vbCrLf & "ORDER BY "
        sql = sql & vbCrLf & "ivasezionale.id"
        Apri_Cs()
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        ' The IvaSezionale table is cleared and refilled, then bound through a new BindingSource,
        ' so the grid always reflects the database and not earlier edits.
        IvaSezionale.Clear()
        IvaSezionale.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim aa1 As New BindingSource(IvaSezionale, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = aa1
        DataGrid1.AutoResizeColumns()
        DataGrid1.AutoResizeRows()
        cs.Close()

        DataGrid1.Refresh()
        ' The whole grid is made read-only after binding; edits happen only through the text boxes
        ' and buttons.
        DataGrid1.ReadOnly = True
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 90
        DataGrid1.Columns(1).HeaderText = " Sez." & vbCrLf & " Gest.Iva"
        DataGrid1.Columns(1).DefaultCellStyle.Format = "#,##0"
        DataGrid1.Columns(2).Width = 180
        DataGrid1.Columns(2).HeaderText = "   descrizione " & vbCrLf & "    "
        DataGrid1.Columns(3).Width = 180
        DataGrid1.Columns(3).HeaderText = "   Area Attività " & vbCrLf & "    "
        DataGrid1.Columns(4).Width = 90
        DataGrid1.Columns(4).HeaderText = "    Data" & vbCrLf & "Def.Acq."
        DataGrid1.Columns(5).Width = 90
        DataGrid1.Columns(5).HeaderText = "    Data" & vbCrLf & "Def.Vend."
        DataGrid1.Columns(6).HeaderText = "Nr Fatt A."
        DataGrid1.Columns(7).HeaderText = "Nr Fatt V."
        DataGrid1.Columns(8).HeaderText = "Progr A"
        DataGrid1.Columns(9).HeaderText = "Progr V"
        DataGrid1.Columns(10).HeaderText = "Nr Corr."
        DataGrid1.Columns(11).HeaderText = "Liquid."
        DataGrid1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' Every column from index 6 to the last gets number format and right alignment, so a
        ' column added at the end of the query is formatted the same way.
        For i = 6 To DataGrid1.ColumnCount - 1
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        DataGrid1.Columns(4).Width = 80
        DataGrid1.Columns(5).Width = 80
        DataGrid1.Columns(6).Width = 50
        DataGrid1.Columns(7).Width = 50
        DataGrid1.Columns(8).Width = 50
        DataGrid1.Columns(9).Width = 50
        DataGrid1.Columns(10).Width = 50
        DataGrid1.Columns(11).Width = 50

        DataGrid1.Columns(1).ReadOnly = True
        DataGrid1.Columns(2).ReadOnly = True
        DataGrid1.Columns(3).ReadOnly = True
        DataGrid1.Columns(4).ReadOnly = True
        DataGrid1.Columns(5).ReadOnly = True

        On Error Resume Next
        ' Restores the scroll position and selection saved by Command3_Click. Out-of-range
        ' indexes, such as after the last row was deleted, fail silently under On Error Resume
        ' Next.
        DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
        DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid1.Rows(0).Selected = False
        DataGrid1.Rows(PosDgv1).Selected = True

    End Sub

	Private Sub I_Iva_sezionali_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Resets the cursor before Back_Form runs as the form closes.
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		Back_Form()
	End Sub

	Private Sub datagrid1_WillChangeRecord(ByVal adReason As ADODB.EventReasonEnum, ByVal cRecords As Integer, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset)
		Dim Annullo As Boolean

		Select Case adReason
			Case ADODB.EventReasonEnum.adRsnAddNew
			Case ADODB.EventReasonEnum.adRsnClose
			Case ADODB.EventReasonEnum.adRsnDelete
			Case ADODB.EventReasonEnum.adRsnFirstChange
			Case ADODB.EventReasonEnum.adRsnMove
			Case ADODB.EventReasonEnum.adRsnRequery
			Case ADODB.EventReasonEnum.adRsnResynch
			Case ADODB.EventReasonEnum.adRsnUndoAddNew
			Case ADODB.EventReasonEnum.adRsnUndoDelete
			Case ADODB.EventReasonEnum.adRsnUndoUpdate
			Case ADODB.EventReasonEnum.adRsnUpdate
		End Select

		If Annullo Then adStatus = ADODB.EventStatusEnum.adStatusCancel
	End Sub

	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
End Class
