Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Partial Friend Class ContabilizzaPdSedeMe
	Inherits System.Windows.Forms.Form
	Dim StringaCs As String
	Dim StringaExportDataGrid2 As String
	Dim StringaExportDataGrid1 As String
	Dim Command As SqlCommand = New SqlCommand()
	Dim Nr_Record As Integer
	Dim C_Conto As Integer
	Dim C_contoCp As Integer
	Dim C_Sede, C_idgruppo1, C_idgruppo2, C_idgruppo3 As Double
	Dim Passi As Double
	Dim Passo_attuale As Double
	Dim i As Integer
	Dim C_cash As Integer
	Dim C_bank As Integer, c_Progetto As Double
	Dim C_Trasf, C_Terzi As Integer
	Dim C_spese, D_cash, D_bank, D_Invii, D_Trans, D_Trasf, D_Terzi As Double
	Dim C_Field As Double
	Dim PP, P As Double
	Dim PrimoNumero As Long
	Dim LastRcdNumber As Long

	Dim C_ContoInvio As Double
	Dim Description As String
	Dim RefN As String
	Dim iddate As Date
	Dim C_SedeAmm As Double
	Dim C_ContoBanca As Double
	Dim C_Contatto As Double
	Dim C_ProgettoRendiconto As Double
	Dim numerotransazione_DC As Double
	Dim C_ProgettoRendicontoSc As Double
	Dim C_ProgettoRendicontoC As Double
	Dim C_SedeCompetenza_C As Double
	Dim C_SedeAmm1 As Double
	Dim ValoreBanca As Double
	Dim C_Contotransfers As Double
	Dim Nettransferred As Double
	Dim CambiatiInforEuro As Double
	Dim AmountInCurrency As Double
	Dim ExchangeRate_C As Double
	Dim C_ContoInviTraLoco As Double
	Dim C_ContoBanca_C As Double
	Dim C_ValutaC As Double
	Dim C_ValutaSc As Double
	Dim Received As Double
	Dim GrossBirr As Double
	Dim C_ContoDiffC As Double
	Dim bankcharges As Double
	Dim DiffCambioCambiati As Double
	Dim DcDCambio As Double
	Dim Importo_cambiato As Double
	Dim Euro_Cambiato As Double
	Dim Parziale_cambiato As Double
	Dim Parziale_Euro_Cambiato As Double
	Dim rapporto As Double
	Dim Parziale As Double
	Dim xRate As Double
	Dim ExchangeRate As Double
	Dim NumeroTransazioneIncasso, NumeroTransazione As Double
	Dim numerotransazione_S As Double
	Dim NumeroTransazioneGcS As Double
	Dim numerotransazione_C As Double
	Dim NumeroTransazioneGcC As Double
	Dim NumeroTransazioneDC As Double
	Dim verofalso As Boolean
	Dim C_received, C_transferred As Double
	Dim NomeFileOrigine As String
	Dim NomeFile As String
	Dim NomeFileZippato As String
	Dim idconto As Integer
	Dim idContatto As Integer
	Dim Posizione As Integer
	Dim iii As Integer
	Dim Absolute_Position As Decimal
	Dim TbI As String
	Dim C_pcontribution As Double
	Dim comodoConto As Integer
	Dim ValutaCaricata As String
	Dim Memo1, Memo2 As Integer
	Dim MemoString As String
	''' <summary>
	''' Reloading here also covers a No answer and the errore_ path, which end Spese without
	''' refreshing the grid.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

		Spese()

		Me.Cursor = System.Windows.Forms.Cursors.Default
		Ridimensiona()
	End Sub

	''' <summary>
	''' The refresh before Close makes FormClosing export what is still in the staging table.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		On Error Resume Next
		Close_rrcd()
		Ridimensiona()
		Me.Close()
		Exit Sub
	End Sub

	Private Sub ContabilizzaPdSedeMe_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		On Error Resume Next
		DataGrid2.Width = Me.Width - 30
		DataGrid2.Height = Me.Height - DataGrid2.Top - Frame2.Height + 40 - Label21.Height - 100
		Frame2.SetBounds((Frame2.Left), DataGrid2.Height + DataGrid2.Top + 10, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		Label21.Width = Me.Width
		Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
	End Sub
	''' <summary>
	''' Left joins keep every staged row visible even when its ids match nothing, with the looked-up
	''' names null. Spese reads the cells by these column names.
	''' </summary>
	Private Function QuerySql() As String
		Dim Appoggio As String = ""
		Appoggio = "Select "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".ID, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".DataTransazione,"
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".DataReport, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".DataDoc, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Progetto,"
		Appoggio = Appoggio & vbCrLf & " progetti.TitoloBreve, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Conto, "
		Appoggio = Appoggio & vbCrLf & " conti.contoreport + ' ' + conti.NomeConto, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Badge, "
		Appoggio = Appoggio & vbCrLf & " B1.Nomesocietà AS NomeContatto, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Description, "

		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Ref_Nr, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Curr, "

		Appoggio = Appoggio & vbCrLf & " valute.Descrizione,"
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Dare, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Avere, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".ContoCp , "
		Appoggio = Appoggio & vbCrLf & " conti_1.NomeConto AS ControPartita,"
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".BadgeCp, "
		Appoggio = Appoggio & vbCrLf & " B2.Nomesocietà, "
		Appoggio = Appoggio & vbCrLf & " E1.città as Comp,"
		Appoggio = Appoggio & vbCrLf & " elencosedi.città as Field,"
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".IDAutonumber, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idprogetto, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idvaluta, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".IdContoCp , "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idconto, "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idContatto,"
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idContattoCp,"
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idSedeAmm,"
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idSedeCompetenza "
		Appoggio = Appoggio & vbCrLf & " FROM         "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & " "
		Appoggio = Appoggio & vbCrLf & " left JOIN contatti B1 ON "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idcontatto = B1.IdContatto "
		Appoggio = Appoggio & vbCrLf & " left JOIN contatti B2 ON "
		Appoggio = Appoggio & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idcontattoCp = B2.IdContatto "
		Appoggio = Appoggio & vbCrLf & " left JOIN conti "
		Appoggio = Appoggio & vbCrLf & " ON ImportaDaXlsMe" & NomePc & ".idconto = conti.IdConto "
		Appoggio = Appoggio & vbCrLf & " left JOIN progetti "
		Appoggio = Appoggio & vbCrLf & " ON ImportaDaXlsMe" & NomePc & ".idprogetto = progetti.ID "
		Appoggio = Appoggio & vbCrLf & " left JOIN valute "
		Appoggio = Appoggio & vbCrLf & " ON ImportaDaXlsMe" & NomePc & ".idvaluta = valute.Id "

		Appoggio = Appoggio & vbCrLf & " left JOIN conti conti_1"
		Appoggio = Appoggio & vbCrLf & "  ON ImportaDaXlsMe" & NomePc & ".IdContoCp = conti_1.IdConto"
		Appoggio = Appoggio & vbCrLf & " left JOIN elencosedi"
		Appoggio = Appoggio & vbCrLf & "  ON ImportaDaXlsMe" & NomePc & ".Idsedeamm = elencosedi.IdSede"
		Appoggio = Appoggio & vbCrLf & " left JOIN elencosedi E1"
		Appoggio = Appoggio & vbCrLf & "  ON ImportaDaXlsMe" & NomePc & ".Idsedecompetenza = E1.Idsede"
		QuerySql = Appoggio
	End Function

	''' <summary>
	''' Looks up a contact whose nomesocietà starts with the first word of Badge, reading dots as
	''' spaces and doubling quotes for the LIKE. The Exit For means only that word is tried. On a
	''' match both ByRef arguments are set. Otherwise they are left unchanged, as they are when
	''' Description is null.
	''' </summary>
	Private Sub cerca_nome(ByRef idconto As Object, ByRef idContatto As Integer)
		Dim p As Integer
		If IsNt(rrcd0.Fields("Description").Value) Then Exit Sub
		i = 0
		For i = CShort(p) To Len(rrcd0.Fields("Badge").Value) - 2
pippo1:
			p = i + 1
			i = InStr(p, rrcd0.Fields("Badge").Value, " ")
			' Consecutive spaces give an empty word, and jumping back skips past them.
			If i = p Then GoTo pippo1
			If i > 0 Then
				Stringa = Mid(rrcd0.Fields("Badge").Value, p, i - p)
			Else
				Stringa = Mid(rrcd0.Fields("Badge").Value, p)
			End If
			Stringa = Replace(Stringa, ".", " ")
			sql = "select idcontatto "
			sql = sql & " from contatti"
			sql = sql & " where nomesocietà "

			sql = sql & " like '" & Replace(Stringa, "'", "''") & "%'"

			rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not rrcd20.EOF Then
				idContatto = rrcd20.Fields("idContatto").Value
				rrcd20.Close()


				idconto = IdContoRiLeggi(idContatto)
				Exit Sub
			End If
			rrcd20.Close()

			Exit For
		Next
	End Sub
	''' <summary>
	''' Maps a contact to the account of its TipoAnagrafica. An unknown contact shows a message and
	''' returns 0.
	''' </summary>
	Function IdContoRiLeggi(ByRef idContatto As Integer) As Object
		Dim TblInput3 As String
		TblInput3 = "Select * from Contatti where Idcontatto = " & idContatto
		Dim Idtipoanagrafica As Integer
		Dim rs3 As New ADODB.Recordset
		rs3.let_ActiveConnection(S_C_sql)
		rs3.Open(TblInput3, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rs3.EOF Then GoTo Errore_
		rs3.MoveFirst()
		Idtipoanagrafica = rs3.Fields("idtipoanagrafica").Value

		rs3.Close()
		TblInput3 = "Select * from TipoAnagrafica where IdTipoAnagrafica = " & Idtipoanagrafica
		rs3.Open(TblInput3, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		rs3.MoveFirst()
		Dim idconto As Double
		idconto = rs3.Fields("idconto").Value
pippo0:

		rs3.Close()
		rs3 = Nothing
		IdContoRiLeggi = idconto

		Exit Function
Errore_:
		MsgBox("Code is missing")
		GoTo pippo0
	End Function
	Private Sub ContabilizzaPdSedeMe_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.Text = Trim(Nome_Azienda) & "  -  Prireno - Contoso Ledger Tools"

		C_idgruppo1 = 0
		C_idgruppo2 = 0
		C_idgruppo3 = 0

		On Error Resume Next

		IdSedeGlobal()

		On Error Resume Next

		Cursor.Current = Cursors.Default
		Ridimensiona()


		Me.Cursor = System.Windows.Forms.Cursors.Default
		Command1.Enabled = True
		Command1.Visible = True
		Command1.TabStop = True

		Command1.Focus()
		TraduciFormContabilizzaPdSedeMe()

		Exit Sub

Etchk_Keys:
		MsgBox(Err.Description)
		Resume Next
	End Sub
	Private Sub Ridimensiona()
		On Error Resume Next
		' The staging table name carries NomePc, so each NomePc value works on its own table.
		sql = QuerySql() & " order by ImportaDaXlsMe" & NomePc & ".ID"
		Apri_Cs()
		Dim lc_dataTable As System.Data.DataTable = New System.Data.DataTable
		Command = cs.CreateCommand()
		Command.CommandText = sql
		StringaExportDataGrid2 = Command.CommandText
		Dim dr As SqlClient.SqlDataReader
		lc_dataTable.Clear()
		lc_dataTable = New DataTable()
		Command = cs.CreateCommand()
		Command.CommandText = sql
		StringaExportDataGrid2 = Command.CommandText

		dr = Command.ExecuteReader()
		lc_dataTable.Load(dr)
		Command.Dispose()
		DataGrid2.InitializeLifetimeService()
		Dim lcsource As New BindingSource(lc_dataTable, Nothing)

		DataGrid2.ReadOnly = False

		DataGrid2.DataSource = lcsource

		If DataGrid2.DataSource IsNot Nothing Then
			For Each Col As DataGridViewColumn In DataGrid2.Columns
				Col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Col.HeaderCell)
				Col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
			Next Col
		End If


		DataGrid2.RowTemplate.Height = 19

		Cs_close(cs, Command)

		DataGrid2.ReadOnly = True
		On Error Resume Next
		' Widths go by position in the QuerySql select list, and columns 14 and 15 are Dare and
		' Avere. Reordering the list shifts all of these.
		DataGrid2.Columns(0).Width = 68

		DataGrid2.Columns(1).Width = 80
		DataGrid2.Columns(2).Width = 80
		DataGrid2.Columns(3).Width = 80
		DataGrid2.Columns(4).Width = 80
		DataGrid2.Columns(5).Width = 100 'progetti
		DataGrid2.Columns(6).Width = 95 'conto
		DataGrid2.Columns(7).Width = 180
		DataGrid2.Columns(8).Width = 100
		DataGrid2.Columns(9).Width = 100
		DataGrid2.Columns(10).Width = 180
		DataGrid2.Columns(11).Width = 95
		DataGrid2.Columns(12).Width = 68
		DataGrid2.Columns(13).Width = 68
		DataGrid2.Columns(16).Width = 95
		DataGrid2.Columns(17).Width = 180
		DataGrid2.Columns(18).Width = 95
		DataGrid2.Columns(19).Width = 180
		DataGrid2.Columns(20).Width = 95
		DataGrid2.Columns(21).Width = 95
		For i = 14 To 15
			DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
			DataGrid2.Columns(i).Width = 90
			DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Next
		' Columns from IDAutonumber on are hidden but must stay in the query, since Spese reads
		' them by name.
		For i = 22 To DataGrid2.Columns.Count - 1
			DataGrid2.Columns(i).Visible = False
		Next
		NumRighe.Text = VB.Str(DataGrid2.RowCount)
		txtFileOrigine.Text = VB.Str(DataGrid2.RowCount)

		' The row counter shows the count from the staging table itself, replacing the grid count
		' set just above.
		rrcd1.Open("Select count(id)  as NR from ImportaDaXlsMe" & NomePc & " ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If Not rrcd1.EOF Then

			If IsDBNull(rrcd1.Fields("NR").Value) = False Then NumRighe.Text = FormatNumber(rrcd1.Fields("NR").Value, 0)

		End If
		rrcd1.Close()
		Exit Sub

	End Sub
	''' <summary>
	''' Posts every staged grid row that passes the checks as one or two PartitaDoppia records: a
	''' debit leg on idconto and a credit leg on IdContoCP. It then deletes the row from the staging
	''' table.
	''' </summary>
	Private Sub Spese()
		Dim PrimoNumeroTrovato As Integer
		PrimoNumeroTrovato = 0


		' Errors before the first posted row show the message in errore_ and close the recordsets
		' without reloading the grid.
		On Error GoTo errore_
		Dim Passi As Double
		If MsgBox("Start import?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
			Exit Sub
		End If
		Ridimensiona()


		Dim Nr_Righe_Griglia As Integer
		Nr_Righe_Griglia = DataGrid2.RowCount

		ProgressBar1.Visible = True

		Passo_attuale = 0
		' Passi becomes the progress step. Example: a Maximum of 10000 and 400 rows give a step of
		' 25. A single row sets the bar to half, then to full at Prossimo.
		Passi = Nr_Righe_Griglia
		If Passi <= 1 Then
			ProgressBar1.Value = ProgressBar1.Maximum / 2
		Else
			ProgressBar1.Value = (ProgressBar1.Maximum / Passi)
			Passi = ProgressBar1.Maximum / Passi
		End If


		Dim RncSlittamento As Integer = 0
		RncSlittamento = 0

		Dim sql As String
		' This recordset is only the target of AddNew for the new PartitaDoppia rows. The rows its
		' filter selects are not read.
		sql = "Select * from PartitaDoppia where idtransazione =0"
		rrcd11.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		C_rig = 0
		While C_rig < DataGrid2.Rows.Count

			' correggo colore celle
			DataGrid2.Rows(C_rig).Selected = True

			Dim TassoDiCambio As Double = 0
			Dim DareRendiconto As Double = 0, AvereRendiconto As Double = 0
			Dim IdProgettoAnno As Double = 0
			Dim IsoValuta_C, iso, isoValuta_rc As String
			Dim ImportoInValuta As Double = 0, ExchangeRate As Double = 0, ImportoInEuro As Double = 0
			Dim ImAvereValuta As Double = 0
			Dim ImDareInValuta As Double = 0
			Dim IsoValuta_P As String = ""
			Dim SocProgetto As Integer = 0


			Dim Sc As String = ""
			Dim Cf As String = ""
			Dim Dc As String = ""
			Dim RifProgetto As Integer = 0

			' A row without DataReport skips the whole posting block and stays in the staging
			' table, so it shows up in the export on close.
			If IsDBNull(DataGrid2.Rows(C_rig).Cells("DataReport").Value) Then
				Nr_Record = Nr_Righe_Griglia - (C_rig)

			Else
				' The return values of both checks are discarded, so a False result does not keep
				' the row from being posted.
				If ControllaDate(DataGrid2.Rows(C_rig).Cells("dataTransazione").Value, _
				 DataGrid2.Rows(C_rig).Cells("DataReport").Value, 10000001, Id_SedeGlobale) = False Then
				End If
				If ControllaDate(DataGrid2.Rows(C_rig).Cells("dataTransazione").Value, _
									 DataGrid2.Rows(C_rig).Cells("DataReport").Value, _
									 DataGrid2.Rows(C_rig).Cells("idprogetto").Value, Id_SedeGlobale) = False Then
				End If

				' These are the gates that leave a row unposted: DataDoc must be a date, the debit
				' and contra accounts must differ, and the project, currency and both accounts
				' must be set. A row that jumps to Prossimo is not deleted.
				If Not IsDate(DataGrid2.Rows(C_rig).Cells("DataDoc").Value) Then GoTo Prossimo
				If IsNt(DataGrid2.Rows(C_rig).Cells("idconto").Value) Then GoTo Prossimo
				If IsNt(DataGrid2.Rows(C_rig).Cells("IdContoCP").Value) Then GoTo Prossimo
				If DataGrid2.Rows(C_rig).Cells("idconto").Value = _
					DataGrid2.Rows(C_rig).Cells("IdContoCP").Value Then GoTo Prossimo
				If IsNt(DataGrid2.Rows(C_rig).Cells("idprogetto").Value) Then GoTo Prossimo
				If IsNt(DataGrid2.Rows(C_rig).Cells("IdValuta").Value) Then GoTo Prossimo

				RncSlittamento = RncSlittamento + 1

				If IsNt(DataGrid2.Rows(C_rig).Cells("idconto").Value) Then GoTo Prossimo
				If IsNt(DataGrid2.Rows(C_rig).Cells("IdContoCP").Value) Then GoTo Prossimo
				' Without a contact, a row is also left unposted when either account appears in
				' tipoanagrafica or uses a badge. Those accounts are posted against a contact or a
				' badge below.
				If IsNt(DataGrid2.Rows(C_rig).Cells("idContatto").Value) Then

					If Not IsNt(DataGrid2.Rows(C_rig).Cells("idconto").Value) And Not _
					IsNt(DataGrid2.Rows(C_rig).Cells("IdContoCP").Value) Then
						Dim Ru As New ADODB.Recordset
						Ru.Open("select * from tipoanagrafica where idconto = " & _
									DataGrid2.Rows(C_rig).Cells("idconto").Value & _
							" or  idconto = " & DataGrid2.Rows(C_rig).Cells("IdContoCP").Value, cn, _
						ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


						If Not Ru.EOF Then
							Ru.Close()
							GoTo Prossimo
						End If
						Ru.Close()
						Ru = Nothing

						If F_UsaBadge(DataGrid2.Rows(C_rig).Cells("idconto").Value) Then GoTo Prossimo

						If F_UsaBadge(DataGrid2.Rows(C_rig).Cells("IdContoCP").Value) Then GoTo Prossimo
					End If
				End If


				' SocProgetto is declared inside the loop with an initial 0, so it is back to 0 on
				' every pass. Unless the row id is 0, every grid row draws a new number into iii,
				' and both legs of the row share that number.
				If IsNt(SocProgetto) Or (Not SocProgetto = DataGrid2.Rows(C_rig).Cells("id").Value) Then
					AggiornaProgressivoPrimaNotaserie(iii)

					SocProgetto = DataGrid2.Rows(C_rig).Cells("id").Value
				End If

				' The first number drawn in this run is kept for the range update and the closing
				' message.
				If PrimoNumeroTrovato = 0 Then
					PrimoNumero = iii
					PrimoNumeroTrovato = 1
				End If
				' From here to the end of the procedure, errors no longer jump to errore_. A
				' failing statement is skipped and execution goes on with the next one, including
				' the update and the delete of the staged row.
				On Error Resume Next
				LastRcdNumber = iii
				If Not (IsNt(DataGrid2.Rows(C_rig).Cells("dare").Value)) Then

					rrcd11.AddNew()

					On Error Resume Next
					rrcd11.Fields("idsede").Value = Id_SedeGlobale

					rrcd11.Fields("NumeroTransazione").Value = iii
					rrcd11.Fields("ref_nr").Value = DataGrid2.Rows(C_rig).Cells("ref_nr").Value
					If Not IsNt(DataGrid2.Rows(C_rig).Cells("nomecontatto").Value) Then


						rrcd11.Fields("ref_nr").Value = rrcd11.Fields("ref_nr").Value & " V. " & DataGrid2.Rows(C_rig).Cells("nomecontatto").Value
					End If


					rrcd11.Fields("dataTransazione").Value = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
					If Not IsNt(DataGrid2.Rows(C_rig).Cells("DataReport").Value) Then
						rrcd11.Fields("DataReport").Value = DataGrid2.Rows(C_rig).Cells("DataReport").Value
					Else
						rrcd11.Fields("DataReport").Value = DataGrid2.Rows(C_rig).Cells("DataDoc").Value
					End If

					rrcd11.Fields("DataFattura").Value = DataGrid2.Rows(C_rig).Cells("DataDoc").Value

					rrcd11.Fields("idContatto").Value = 0
					rrcd11.Fields("idconto").Value = DataGrid2.Rows(C_rig).Cells("idconto").Value
					' Badge accounts post with idContatto 0 and carry the badge. For other
					' accounts, when the row has a contact and F_ContoDebitoAanagrafica holds for
					' the account, the contact is kept and the account is replaced by the one of
					' the contact's type.
					If (F_UsaBadge(rrcd11.Fields("idconto").Value)) Then
						If Not IsNt(DataGrid2.Rows(C_rig).Cells("Badge").Value) Then

							rrcd11.Fields("Badge").Value = _
												F_Badge(DataGrid2.Rows(C_rig).Cells("idContatto").Value)
						End If

						rrcd11.Fields("idconto").Value = DataGrid2.Rows(C_rig).Cells("idconto").Value
						rrcd11.Fields("idContatto").Value = 0

					Else


						If Not IsNt(DataGrid2.Rows(C_rig).Cells("idContatto").Value) And _
							F_ContoDebitoAanagrafica(DataGrid2.Rows(C_rig).Cells("idconto").Value) Then
							rrcd11.Fields("idContatto").Value = DataGrid2.Rows(C_rig).Cells("idContatto").Value
							rrcd11.Fields("idconto").Value = IdContoRiLeggi(DataGrid2.Rows(C_rig).Cells("idContatto").Value)
						End If
					End If
					rrcd11.Fields("IdGruppo").Value = Conto_Collegato(rrcd11.Fields("idconto").Value)
					rrcd11.Fields("idprogetto").Value = Progetto_Collegato(rrcd11.Fields("idconto").Value)
					rrcd11.Fields("idprogettorendiconto").Value = DataGrid2.Rows(C_rig).Cells("idprogetto").Value
					rrcd11.Fields("idsedecompetenza").Value = Sede_progetto(rrcd11.Fields("idprogettorendiconto").Value)


					' For project 10000001 the competence site comes from the staged row rather
					' than from Sede_progetto.
					If rrcd11.Fields("idprogettorendiconto").Value = 10000001 Then
						rrcd11.Fields("idsedecompetenza").Value = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
					End If
					' With no administrative site on the row, it falls back to the competence site
					' worked out just above, so this step must run after that one.
					If IsNt(DataGrid2.Rows(C_rig).Cells("idsedeamm").Value) Then
						rrcd11.Fields("idsedeamm").Value = rrcd11.Fields("idsedecompetenza").Value
					Else

						rrcd11.Fields("idsedeamm").Value = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
					End If
					rrcd11.Fields("Description").Value = Trim(Mid(DataGrid2.Rows(C_rig).Cells("Description").Value, 1, 60))

					rrcd11.Fields("IdValuta").Value = DataGrid2.Rows(C_rig).Cells("IdValuta").Value

					rrcd11.Fields("IdPrevidenza").Value = 0
					rrcd11.Fields("idPagamento").Value = 0
					rrcd11.Fields("importodepositi").Value = 0
					rrcd11.Fields("importoprelievi").Value = 0
					rrcd11.Fields("eurodepositi").Value = 0
					rrcd11.Fields("europrelievi").Value = 0

					' Currency 1001 is posted without conversion, and the euro fields take the
					' amount itself. Any other currency is converted with the rate for DataReport
					' and the row's Curr code.
					If rrcd11.Fields("IdValuta").Value = 1001 Then

						rrcd11.Fields("eurodepositi").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("dare").Value, 2)
						If Not IsNt(DataGrid2.Rows(C_rig).Cells("dare").Value) Then
							rrcd11.Fields("importodepositi").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("dare").Value, 2)
						End If


					Else
						rrcd11.Fields("importodepositi").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("dare").Value, 2)
						rrcd11.Fields("eurodepositi").Value = _
						  F_CambioInforEuro((rrcd11.Fields("importodepositi").Value), rrcd11.Fields("DataReport").Value, _
						  DataGrid2.Rows(C_rig).Cells("Curr").Value)
						rrcd11.Fields("europrelievi").Value = F_CambioInforEuro((rrcd11.Fields("importoprelievi").Value), rrcd11.Fields("DataReport").Value, _
				 DataGrid2.Rows(C_rig).Cells("Curr").Value)
					End If

					' A negative amount moves to the opposite side as a positive one. Example: a
					' dare of -150.00 gives importodepositi -150.00, which becomes importoprelievi
					' 150.00 with importodepositi 0. The euro fields are handled first, then the
					' currency fields, each pair in both directions.
					If rrcd11.Fields("europrelievi").Value < 0 Then
						rrcd11.Fields("eurodepositi").Value = rrcd11.Fields("europrelievi").Value * -1
						rrcd11.Fields("europrelievi").Value = 0
					End If

					If rrcd11.Fields("eurodepositi").Value < 0 Then
						rrcd11.Fields("europrelievi").Value = rrcd11.Fields("eurodepositi").Value * -1
						rrcd11.Fields("eurodepositi").Value = 0

					End If

					If rrcd11.Fields("importoprelievi").Value < 0 Then
						rrcd11.Fields("importodepositi").Value = rrcd11.Fields("importoprelievi").Value * -1
						rrcd11.Fields("importoprelievi").Value = 0

					End If

					If rrcd11.Fields("importodepositi").Value < 0 Then
						rrcd11.Fields("importoprelievi").Value = rrcd11.Fields("importodepositi").Value * -1
						rrcd11.Fields("importodepositi").Value = 0

					End If
					rrcd11.Fields("definito").Value = 0
					rrcd11.Fields("Spunta").Value = 0
					rrcd11.Fields("Correzione").Value = 0
					' Rounding comes after the sign swaps, so each stored amount keeps two
					' decimals.
					rrcd11.Fields("importodepositi").Value = Math.Round(rrcd11.Fields("importodepositi").Value, 2)

					rrcd11.Fields("importoprelievi").Value = Math.Round(rrcd11.Fields("importoprelievi").Value, 2)
					rrcd11.Fields("eurodepositi").Value = Math.Round(rrcd11.Fields("eurodepositi").Value, 2)

					rrcd11.Fields("europrelievi").Value = Math.Round(rrcd11.Fields("europrelievi").Value, 2)

					If IsNt(rrcd11.Fields("Description").Value) Then
						rrcd11.Fields("Description").Value = "A"
					End If

					' -1 is the VB True value. Rows that touch the transfers account on either
					' side are posted with definito set.
					If DataGrid2.Rows(C_rig).Cells("idconto").Value = F_ContoTransfers() Or _
						DataGrid2.Rows(C_rig).Cells("IdContoCP").Value = F_ContoTransfers() Then
						rrcd11.Fields("definito").Value = -1
					End If

					On Error Resume Next
					rrcd11.Fields("DValuta").Value = 0
					rrcd11.Fields("AValuta").Value = 0
					' For currency 1001 the currency fields are set again from the euro fields, so
					' both pairs end up equal after the sign swaps.
					If rrcd11.Fields("IdValuta").Value = 1001 Then
						rrcd11.Fields("importodepositi").Value = rrcd11.Fields("eurodepositi").Value
						rrcd11.Fields("importoprelievi").Value = rrcd11.Fields("europrelievi").Value
					End If



					rrcd11.Fields("DValuta").Value = 0
					rrcd11.Fields("AValuta").Value = 0
					' The reporting amount is the posted amount times the rate for the row's
					' currency on DataFattura for the reporting project. Example: 200.00 at a rate
					' of 1.1 gives 220.00. The result is not rounded.
					rrcd11.Fields("DareRendiconto").Value = rrcd11.Fields("importodepositi").Value * _
					 F_TassoRendiconto(StringaValuta(rrcd11.Fields("IdValuta").Value), _
					 rrcd11.Fields("DataFattura").Value, rrcd11.Fields("idprogettorendiconto").Value)
					rrcd11.Fields("AvereRendiconto").Value = rrcd11.Fields("importoprelievi").Value * _
					  F_TassoRendiconto(StringaValuta(rrcd11.Fields("IdValuta").Value), _
												  rrcd11.Fields("DataFattura").Value, rrcd11.Fields("idprogettorendiconto").Value)


					' IsoValuta holds the reporting currency of the project, not the currency of
					' the row. TassoCambio stores the same rate used for the two reporting
					' amounts.
					rrcd11.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd11.Fields("idprogettorendiconto").Value))
					rrcd11.Fields("TassoCambio").Value = F_TassoRendiconto(StringaValuta(rrcd11.Fields("IdValuta").Value), _
					rrcd11.Fields("DataFattura").Value, rrcd11.Fields("idprogettorendiconto").Value)

					Cn_rrcd1Update(rrcd11)

				End If

				' The credit leg mirrors the debit leg. It posts the avere amount on the contra
				' account under the same transaction number.
				If Not IsNt(DataGrid2.Rows(C_rig).Cells("avere").Value) Then

					rrcd11.AddNew()
					rrcd11.Fields("idsede").Value = Id_SedeGlobale
					rrcd11.Fields("NumeroTransazione").Value = iii
					rrcd11.Fields("ref_nr").Value = DataGrid2.Rows(C_rig).Cells("ref_nr").Value
					If Not IsNt(DataGrid2.Rows(C_rig).Cells("nomecontatto").Value) Then
						rrcd11.Fields("ref_nr").Value = rrcd11.Fields("ref_nr").Value & " " & DataGrid2.Rows(C_rig).Cells("nomecontatto").Value
					End If
					If Not IsNt(DataGrid2.Rows(C_rig).Cells("Checks").Value) Then

						rrcd11.Fields("ref_nr").Value = rrcd11.Fields("ref_nr").Value & " Chk " & _
													   DataGrid2.Rows(C_rig).Cells("Checks").Value
					End If

					rrcd11.Fields("dataTransazione").Value = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
					If Not IsNt(DataGrid2.Rows(C_rig).Cells("DataReport").Value) Then
						rrcd11.Fields("DataReport").Value = DataGrid2.Rows(C_rig).Cells("DataReport").Value
					Else
						rrcd11.Fields("DataReport").Value = DataGrid2.Rows(C_rig).Cells("DataDoc").Value
					End If

					rrcd11.Fields("DataFattura").Value = DataGrid2.Rows(C_rig).Cells("DataDoc").Value

					rrcd11.Fields("idconto").Value = DataGrid2.Rows(C_rig).Cells("IdContoCP").Value
					rrcd11.Fields("idContatto").Value = 0
					If (F_UsaBadge(rrcd11.Fields("IdContoCP").Value)) Then
						If Not IsNt(DataGrid2.Rows(C_rig).Cells("Badge").Value) Then

							rrcd11.Fields("Badge").Value = _
												F_Badge(DataGrid2.Rows(C_rig).Cells("idContattocp").Value)
						End If
						rrcd11.Fields("idconto").Value = DataGrid2.Rows(C_rig).Cells("IdContoCP").Value
						rrcd11.Fields("idContatto").Value = 0
					Else
						If Not IsNt(DataGrid2.Rows(C_rig).Cells("idContattoCp").Value) And _
							F_ContoDebitoAanagrafica(DataGrid2.Rows(C_rig).Cells("IdContoCP").Value) Then
							rrcd11.Fields("idContatto").Value = _
													   DataGrid2.Rows(C_rig).Cells("idContattoCp").Value
							rrcd11.Fields("idconto").Value = IdContoRiLeggi(DataGrid2.Rows(C_rig).Cells("idContattoCp").Value)
						End If
					End If
					rrcd11.Fields("IdGruppo").Value = Conto_Collegato(rrcd11.Fields("idconto").Value)
					rrcd11.Fields("idprogetto").Value = Progetto_Collegato(rrcd11.Fields("idconto").Value)
					rrcd11.Fields("idprogettorendiconto").Value = _
						DataGrid2.Rows(C_rig).Cells("idprogetto").Value
					rrcd11.Fields("idsedecompetenza").Value = Sede_progetto(rrcd11.Fields("idprogettorendiconto").Value)
					If rrcd11.Fields("idprogettorendiconto").Value = 10000001 Then
						rrcd11.Fields("idsedecompetenza").Value = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
					End If
					If IsNt(DataGrid2.Rows(C_rig).Cells("idsedeamm").Value) Then
						rrcd11.Fields("idsedeamm").Value = rrcd11.Fields("idsedecompetenza").Value
					Else

						rrcd11.Fields("idsedeamm").Value = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
					End If
					If IsNt(DataGrid2.Rows(C_rig).Cells("idsedeamm").Value) Then
						rrcd11.Fields("idsedeamm").Value = rrcd11.Fields("idsedecompetenza").Value
					Else

						rrcd11.Fields("idsedeamm").Value = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
					End If
					rrcd11.Fields("Description").Value = Trim(Mid(DataGrid2.Rows(C_rig).Cells("Description").Value, 1, 60))

					rrcd11.Fields("IdValuta").Value = DataGrid2.Rows(C_rig).Cells("IdValuta").Value

					rrcd11.Fields("IdPrevidenza").Value = 0
					rrcd11.Fields("idPagamento").Value = 0
					rrcd11.Fields("importodepositi").Value = 0
					rrcd11.Fields("importoprelievi").Value = 0
					rrcd11.Fields("eurodepositi").Value = 0
					rrcd11.Fields("europrelievi").Value = 0
					If rrcd11.Fields("IdValuta").Value = 1001 Then
						rrcd11.Fields("importodepositi").Value = 0
						rrcd11.Fields("importoprelievi").Value = DataGrid2.Rows(C_rig).Cells("avere").Value
						rrcd11.Fields("depositi").Value = 0
						If Not IsNt(DataGrid2.Rows(C_rig).Cells("avere").Value) Then
							rrcd11.Fields("europrelievi").Value = DataGrid2.Rows(C_rig).Cells("avere").Value
						End If
					Else
						rrcd11.Fields("importodepositi").Value = 0
						If Not IsNt(DataGrid2.Rows(C_rig).Cells("avere").Value) Then
							rrcd11.Fields("importoprelievi").Value = DataGrid2.Rows(C_rig).Cells("avere").Value
						End If

						rrcd11.Fields("eurodepositi").Value = _
						  F_CambioInforEuro((rrcd11.Fields("importodepositi").Value), rrcd11.Fields("DataReport").Value, _
						  DataGrid2.Rows(C_rig).Cells("Curr").Value)
						rrcd11.Fields("europrelievi").Value = F_CambioInforEuro((rrcd11.Fields("importoprelievi").Value), rrcd11.Fields("DataReport").Value, _
				 DataGrid2.Rows(C_rig).Cells("Curr").Value)
					End If
					If rrcd11.Fields("europrelievi").Value < 0 Then
						rrcd11.Fields("eurodepositi").Value = rrcd11.Fields("europrelievi").Value * -1
						rrcd11.Fields("europrelievi").Value = 0
					End If

					If rrcd11.Fields("eurodepositi").Value < 0 Then
						rrcd11.Fields("europrelievi").Value = rrcd11.Fields("eurodepositi").Value * -1
						rrcd11.Fields("eurodepositi").Value = 0

					End If

					If rrcd11.Fields("importoprelievi").Value < 0 Then
						rrcd11.Fields("importodepositi").Value = rrcd11.Fields("importoprelievi").Value * -1
						rrcd11.Fields("importoprelievi").Value = 0

					End If

					If rrcd11.Fields("importodepositi").Value < 0 Then
						rrcd11.Fields("importoprelievi").Value = rrcd11.Fields("importodepositi").Value * -1
						rrcd11.Fields("importodepositi").Value = 0

					End If
					rrcd11.Fields("definito").Value = 0
					rrcd11.Fields("Spunta").Value = 0
					rrcd11.Fields("Correzione").Value = 0
					rrcd11.Fields("importodepositi").Value = Math.Round(rrcd11.Fields("importodepositi").Value, 2)

					rrcd11.Fields("importoprelievi").Value = Math.Round(rrcd11.Fields("importoprelievi").Value, 2)
					rrcd11.Fields("eurodepositi").Value = Math.Round(rrcd11.Fields("eurodepositi").Value, 2)

					rrcd11.Fields("europrelievi").Value = Math.Round(rrcd11.Fields("europrelievi").Value, 2)

					If IsNt(rrcd11.Fields("Description").Value) Then
						rrcd11.Fields("Description").Value = "A"
					End If

					If DataGrid2.Rows(C_rig).Cells("idconto").Value = F_ContoTransfers() Or _
						DataGrid2.Rows(C_rig).Cells("IdContoCP").Value = F_ContoTransfers() Then
						rrcd11.Fields("definito").Value = -1
					End If

					On Error Resume Next
					rrcd11.Fields("DValuta").Value = 0
					rrcd11.Fields("AValuta").Value = 0
					If rrcd11.Fields("IdValuta").Value = 1001 Then
						rrcd11.Fields("importodepositi").Value = rrcd11.Fields("eurodepositi").Value
						rrcd11.Fields("importoprelievi").Value = rrcd11.Fields("europrelievi").Value
					End If


					rrcd11.Fields("DValuta").Value = 0
					rrcd11.Fields("AValuta").Value = 0
					rrcd11.Fields("DareRendiconto").Value = rrcd11.Fields("importodepositi").Value * _
					F_TassoRendiconto(StringaValuta(rrcd11.Fields("IdValuta").Value), _
					 rrcd11.Fields("DataFattura").Value, rrcd11.Fields("idprogettorendiconto").Value)
					rrcd11.Fields("AvereRendiconto").Value = rrcd11.Fields("importoprelievi").Value * _
					 F_TassoRendiconto(StringaValuta(rrcd11.Fields("IdValuta").Value), _
												  rrcd11.Fields("DataFattura").Value, rrcd11.Fields("idprogettorendiconto").Value)


					rrcd11.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd11.Fields("idprogettorendiconto").Value))
					rrcd11.Fields("TassoCambio").Value = F_TassoRendiconto(StringaValuta(rrcd11.Fields("IdValuta").Value), _
					rrcd11.Fields("DataFattura").Value, rrcd11.Fields("idprogettorendiconto").Value)
					Cn_rrcd1Update(rrcd11)


				End If

				' The staged row is deleted by IDAutonumber only after its legs are written.
				' Skipped rows never reach this point.
				cn.Execute("delete from ImportaDaXlsMe" & NomePc & " where IDAutonumber = " & _
					  DataGrid2.Rows(C_rig).Cells("IDAutonumber").Value)
			End If


Prossimo:


			If Passi <> 1 Then
				Passo_attuale = Passo_attuale + Passi
				' Setting ProgressBar.Value above Maximum throws, hence the clamp.
				If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
				ProgressBar1.Value = Passo_attuale
			Else
				ProgressBar1.Value = ProgressBar1.Maximum
			End If

			C_rig = C_rig + 1
		End While

		' Reloading leaves only the unposted rows in the grid, and FormClosing exports those to
		' Excel.
		Ridimensiona()

		rrcd11.Close()
		' PrimoNumero and LastRcdNumber bound the numbers drawn in this run. They are form fields,
		' so when no row is posted they keep their earlier values, or 0.
		P_AggiornaLocoSerie(PrimoNumero, LastRcdNumber, Id_SedeGlobale)

		MsgBox("Record number between " & PrimoNumero & "and " & LastRcdNumber)

		Close_rrcd()
		Exit Sub

errore_:
		MsgBox("Data are not completed, pls modify Xls File")
		Close_rrcd()
	End Sub
	''' <summary>
	''' Leftover rows are copied through the clipboard into the ExpForm sheet and saved as
	''' ErroriImportazione, so the clipboard content is replaced. Nothing is exported when the grid
	''' is empty.
	''' </summary>
	Private Sub ContabilizzaPdSedeMe_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		If Information.IsNothing(DataGrid2) Then Exit Sub
		Dim Nr_Righe_Griglia As Integer
		Nr_Righe_Griglia = DataGrid2.RowCount
		If Nr_Righe_Griglia <= 0 Then Exit Sub

		Dim NomeFileErrori As String

		GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
		MyXl.Application.Visible = True
		FocusSheet("ExpForm")

		DataGrid2.SelectAll()
		Clipboard.SetDataObject(DataGrid2.GetClipboardContent)
		xlSheet.Range("A1").Activate()
		xlSheet.Paste()
		xlSheet.Cells.Select()
		xlSheet.Cells.EntireColumn.AutoFit()
		NomeFileErrori = "ErroriImportazione"
		SalvaXls(NomeFileErrori)
	End Sub


	Private Sub ContabilizzaPdSedeMe_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Avvio_utilities.Visible = True
	End Sub

	Private Sub TraduciFormContabilizzaPdSedeMe()
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				Label1.Text = "C/Account"
				Label12.Text = "Rows"
				Label2.Text = "Local XLS file"
				Label21.Text = "Import Pn"
			Case "ES"
				Label1.Text = "C/Cuenta"
				Label12.Text = "Filas"
				Label2.Text = "Archivos XLS locales"
				Label21.Text = "Importar PN"
			Case "PO"
				Label1.Text = "C/Quenta"
				Label12.Text = "Linhas"
				Label2.Text = "Arquivos XLS locais"
				Label21.Text = "Importar Pn"
			Case "FR"
				Label1.Text = "C/Conte"
				Label12.Text = "Lignes"
				Label2.Text = "Fichiers XLS locaux"
				Label21.Text = "Importer Pn"

			' Any language code not listed above gets these labels.
			Case Else
				Label1.Text = "C/Partita"
				Label12.Text = "Righe"
				Label2.Text = "File Xls locale"
				Label21.Text = "Importa Pn"

		End Select
	End Sub

End Class
