' Lets the user move from this form to the movement filter form for one of four accounts, and
' prepares and lists exchange-difference data kept in a per-machine table whose name ends with
' NomePc. Each of the four KeyUp handlers reacts only to a bare F6. It checks the date fields,
' copies the context and account id into shared variables, fills MovimentiFiltri_Pd, shows it and
' hides this form. AggiornaValoriDC runs a fixed sequence of updates on the table, where later
' steps depend on the definito mark set earlier. DCRidimensiona reads the same table into
' DCDataGrid1, taking rates from the table picked by the Option1/Option4 pair.
Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form
	
''' <summary>
''' Opens the filter form for Id_contoFdoRischiCambioP. Nothing happens when that id is empty by
''' IsNothing.IsNt, when the key is not a bare F6, or when either date field is blank or not a date.
''' </summary>
Private Sub VFdoRischiCambioP_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VFdoRischiCambioP.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' Modifier keys sit in the upper 16 bits of KeyData, so this is 0 only with no Shift, Ctrl
		' or Alt; Shift+F6 gives &H10075 \ &H10000 = 1 and is ignored.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		Dim Esiste As Double
		
		Esiste = Id_contoFdoRischiCambioP
		' Set before the first check, so in this handler any error from here on is skipped and the
		' next line runs.
		On Error Resume Next
		If IsNothing.IsNt(Esiste) Then Exit Sub
		If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then
			If IsNothing.IsNt(DataFine.Text) Then Exit Sub
			If IsNothing.IsNt(DataInizio.Text) Then Exit Sub
			If Not IsDate(DataFine.Text) Then Exit Sub
			If Not IsDate(DataInizio.Text) Then Exit Sub
			
			' Project, currency and site come from C_Progetto, C_valuta1 and C_Sede and are zeroed
			' at the end, so they hold these values only while the filter form is loaded and
			' activated.
			NomeContabilità = "Partitadoppia"
			Id_Progetto = C_Progetto
			Id_Valuta = C_valuta1
			Id_SedeCompetenza = C_Sede
			
			' Id_conto stays set after the handler ends, unlike the three ids zeroed below.
			Id_conto = Id_contoFdoRischiCambioP
			MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
			MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
			MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.Check5.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
			MovimentiFiltri_Pd.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked
			
			' The same values are written again after LoadForm, so whatever the load leaves in
			' these controls is replaced by this form's dates and checkbox states.
			LoadForm("MovimentiFiltri_Pd", True)
			MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
			MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
			MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.Check5.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
			MovimentiFiltri_Pd.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.Activate()
			Id_Progetto = 0
			Id_Valuta = 0
			Id_SedeCompetenza = 0
			' Hide, not Close, so this form and its field values remain available afterwards.
			Me.Hide()
		End If
	End Sub

	
''' <summary>
''' Same steps as the handler above, for Id_contoRischiCambioNReal, except that On Error Resume Next
''' takes effect only after the date checks.
''' </summary>
Private Sub VFdoRischiCambioA_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VFdoRischiCambioA.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		Dim Esiste As Double
		
		Esiste = Id_contoRischiCambioNReal
		If IsNothing.IsNt(Esiste) Then Exit Sub
		If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then
			If IsNothing.IsNt(DataFine.Text) Then Exit Sub
			If IsNothing.IsNt(DataInizio.Text) Then Exit Sub
			If Not IsDate(DataFine.Text) Then Exit Sub
			If Not IsDate(DataInizio.Text) Then Exit Sub
			
			NomeContabilità = "Partitadoppia"
			On Error Resume Next
			Id_Progetto = C_Progetto
			Id_Valuta = C_valuta1
			Id_SedeCompetenza = C_Sede
			
			Id_conto = Id_contoRischiCambioNReal
			MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
			MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
			MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.Check5.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
			MovimentiFiltri_Pd.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked
			
			LoadForm("MovimentiFiltri_Pd", True)
			MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
			MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
			MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.Check5.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
			MovimentiFiltri_Pd.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.Activate()
			Id_Progetto = 0
			Id_Valuta = 0
			Id_SedeCompetenza = 0
			Me.Hide()
		End If
	End Sub

	
''' <summary>
''' Same steps as the handler above, for Id_contoSpravvRischiCambioP.
''' </summary>
Private Sub SCambioP_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SCambioP.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		Dim Esiste As Double
		
		Esiste = Id_contoSpravvRischiCambioP
		If IsNothing.IsNt(Esiste) Then Exit Sub
		If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then
			If IsNothing.IsNt(DataFine.Text) Then Exit Sub
			If IsNothing.IsNt(DataInizio.Text) Then Exit Sub
			If Not IsDate(DataFine.Text) Then Exit Sub
			If Not IsDate(DataInizio.Text) Then Exit Sub
			
			NomeContabilità = "Partitadoppia"
			On Error Resume Next
			Id_Progetto = C_Progetto
			Id_Valuta = C_valuta1
			Id_SedeCompetenza = C_Sede
			
			Id_conto = Id_contoSpravvRischiCambioP
			MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
			MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
			MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.Check5.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
			MovimentiFiltri_Pd.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked
			
			LoadForm("MovimentiFiltri_Pd", True)
			MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
			MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
			MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.Check5.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
			MovimentiFiltri_Pd.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.Activate()
			Id_Progetto = 0
			Id_Valuta = 0
			Id_SedeCompetenza = 0
			Me.Hide()
		End If
	End Sub

	
''' <summary>
''' Same steps as the handler above, for Id_contoSpravvRischiCambioA.
''' </summary>
Private Sub SCambioA_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SCambioA.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		Dim Esiste As Double
		
		Esiste = Id_contoSpravvRischiCambioA
		If IsNothing.IsNt(Esiste) Then Exit Sub
		If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then
			If IsNothing.IsNt(DataFine.Text) Then Exit Sub
			If IsNothing.IsNt(DataInizio.Text) Then Exit Sub
			If Not IsDate(DataFine.Text) Then Exit Sub
			If Not IsDate(DataInizio.Text) Then Exit Sub
			
			NomeContabilità = "Partitadoppia"
			On Error Resume Next
			Id_Progetto = C_Progetto
			Id_Valuta = C_valuta1
			Id_SedeCompetenza = C_Sede
			
			Id_conto = Id_contoSpravvRischiCambioA
			MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
			MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
			MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.Check5.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
			MovimentiFiltri_Pd.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked
			
			LoadForm("MovimentiFiltri_Pd", True)
			MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
			MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
			MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.Check5.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
			MovimentiFiltri_Pd.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked
			MovimentiFiltri_Pd.Activate()
			Id_Progetto = 0
			Id_Valuta = 0
			Id_SedeCompetenza = 0
			Me.Hide()
		End If
	End Sub
	
	''' <summary>
	''' Each update has its own error handler. It shows the error and leaves.
	''' </summary>
	Private Sub AggiornaValoriDC()
' Each label switches the active handler to the next step. After an error, updates already run
' stay applied and the later ones are skipped.
Inizio: 
		On Error GoTo Salta
		
		
		' Sets EuroCont on every row to deposits minus withdrawals; for example, eurodepositi 150
		' and europrelievi 40 give 110.
		sql = "update PartitaDoppiaDiffCambi" & NomePc & " set EuroCont = eurodepositi-europrelievi"
		
		cn.Execute(sql)
		
		' Every row is reset to 0 first, so only the rows matched by the next update end up marked
		' -1, the mark the two updates below select on.
		sql = "update PartitaDoppiaDiffCambi" & NomePc & " set definito = 0 "
		
		cn.Execute(sql)
		
		' The built condition is (idconto = A or idconto = P) OR idValuta = 1001, so a row is
		' marked if it is on either difference account or has currency 1001.
		sql = "update PartitaDoppiaDiffCambi" & NomePc & " set definito = -1 where "
		
		sql = sql & " (idconto =" & Id_contoDiffCambioA
		sql = sql & " or "
		sql = sql & " idconto =" & Id_contoDiffCambioP
		sql = sql & ") "
		sql = sql & " OR idValuta = 1001"
		
		
		cn.Execute(sql)
InizioA: 
		On Error GoTo SaltaA
		
		' The idValuta > 1001 filter leaves out rows marked only because their currency is 1001.
		' Only marked rows on the two accounts with a higher currency id get the Uic copies.
		sql = "update PartitaDoppiaDiffCambi" & NomePc & " set"
		sql = sql & " europrelieviUic = europrelievi,"
		sql = sql & " eurodepositiUic = eurodepositi"
		sql = sql & " where "
		sql = sql & " (Definito =-1) "
		sql = sql & " and idValuta > 1001"
		cn.Execute(sql)
InizioB: 
		On Error GoTo SaltaB
		' The same rows get the net amount in Euroreport, so the example row on
		' Id_contoDiffCambioA with idValuta 1002 gets 110.
		sql = "update PartitaDoppiaDiffCambi" & NomePc & " set Euroreport = eurodepositi-europrelievi "
		sql = sql & " where definito = -1 "
		sql = sql & " and idValuta > 1001"
		cn.Execute(sql)
InizioC: 
		On Error GoTo SaltaC
		
		' Runs on all rows, marked or not, and comes last so it overrides the previous step: that
		' row, with importodepositi and importoprelievi both 0, ends with Euroreport 0.
		sql = "update PartitaDoppiaDiffCambi" & NomePc & " set Euroreport = 0 where importodepositi=0 and importoprelievi =0 "
		
		cn.Execute(sql)
		Exit Sub
Salta: 
		MsgBox(Err.Number & " " & Err.Description)
		Err.Clear()
		Exit Sub
SaltaA: 
		MsgBox(Err.Number & " " & Err.Description)
		Err.Clear()
		Exit Sub
SaltaB: 
		MsgBox(Err.Number & " " & Err.Description)
		Err.Clear()
		Exit Sub
SaltaC: 
		MsgBox(Err.Number & " " & Err.Description)
		Err.Clear()
		Exit Sub
	End Sub
	''' <summary>
	''' Fills DCDataGrid1 with one row per IdValuta and description in the table. With both dates
	''' filled, it keeps only currencies that have transactions in the range and no rate row
	''' starting on DataFine.
	''' </summary>
	Private Sub DCRidimensiona()
		
		Dim R As DataTable
		On Error Resume Next
		sql = "SELECT     "
		sql = sql & vbCrLf & " D.IdValuta, "
		sql = sql & vbCrLf & " V.Descrizione"
		sql = sql & vbCrLf & " FROM         "
		sql = sql & vbCrLf & " PartitaDoppiaDiffCambi" & NomePc & " AS D "
		' The LEFT JOIN keeps currencies with no matching valute row. Their Descrizione is NULL,
		' so the IsoValuta comparison is never true and they pass the NOT EXISTS test.
		sql = sql & vbCrLf & " LEFT OUTER JOIN  valute AS V ON D.IdValuta = V.Id"
		' If either date field is empty, the WHERE clause is left out and every currency in the
		' table is listed.
		If Not IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
			sql = sql & vbCrLf & " WHERE     "
			sql = sql & vbCrLf & " D.DataTransazione BETWEEN " & StringaData(CDate(DataInizio.Text)) & " AND " & StringaData(CDate(DataFine.Text))
			
			
			sql = sql & vbCrLf & " AND"
			sql = sql & vbCrLf & "       (NOT EXISTS"
			sql = sql & vbCrLf & "           (SELECT     IsoValuta"
			sql = sql & vbCrLf & "           FROM    "
			' Option4 makes CambiUIC the rate source; otherwise CambiInfoEuro is used.
			If Option4.Checked Then
				sql = sql & vbCrLf & "           CambiUIC AS CC"
			Else
				sql = sql & vbCrLf & "           CambiInfoEuro AS CC"
			End If
			
			sql = sql & vbCrLf & "           WHERE      (IsoValuta = V.Descrizione) AND (Inizio = " & StringaData(CDate(DataFine.Text)) & ")))"
			
		End If
		
		sql = sql & vbCrLf & " GROUP BY D.IdValuta, V.Descrizione"
		
		
		
		Apri_Cs4()
		R = New DataTable
		Command4 = cs4.CreateCommand
		Command4.CommandText = sql
		StringaExportDCDataGrid1 = Command4.CommandText
		R.Clear()
		
		' DataTable.Load reads every row now, so the grid keeps its data after the connection is
		' closed below.
		R.Load(Command4.ExecuteReader)
		
		
		DCDataGrid1.InitializeLifetimeService()
		Dim DCSource As New System.Windows.Forms.BindingSource(R, Nothing)
		' ReadOnly is off while the columns are set up and is switched back on once they are done.
		DCDataGrid1.ReadOnly = False
		DCDataGrid1.DataSource = DCSource
		With DCDataGrid1
			If .DataSource Is Nothing = False Then
				For Each DtColumn As DataGridViewColumn In .Columns
					DtColumn.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(DtColumn.HeaderCell)
					DtColumn.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
				Next
			End If
		End With
		
		
		DCDataGrid1.RowTemplate.Height = 19
		
		Cs_close(cs4, Command4)
		DCDataGrid1.ReadOnly = True
		On Error Resume Next
		' Column 0 is IdValuta, hidden; column 1 is the description. With Resume Next, a grid with
		' fewer columns does not stop the method.
		DCDataGrid1.Columns(0).Visible = False
		DCDataGrid1.Columns(1).Width = 60
		
	End Sub
	
	''' <summary>
	''' Keeps Option1 and Option4 exclusive: when one becomes checked, the other is cleared. That
	''' clearing raises the other's CheckedChanged, which returns at once because its Checked is
	''' False, so there is no loop.
	''' </summary>
	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
		If eventSender.Checked Then
			If Option1.Checked Then Option4.Checked = False Else Option4.Checked = True
		End If
	End Sub
	
	''' <summary>
	''' Mirror of the handler above, with the two options swapped.
	''' </summary>
	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option4.CheckedChanged
		If eventSender.Checked Then
			If Option4.Checked Then Option1.Checked = False Else Option1.Checked = True
		End If
	End Sub
	
End Class
