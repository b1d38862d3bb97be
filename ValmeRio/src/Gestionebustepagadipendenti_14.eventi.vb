' Handles the events of a payslip form. Amount fields are normalised to two decimals and move
' focus forward on Enter. When the form is first shown, it fills the lookup combos, works out the
' slip's reporting project from the accounts in its detail rows, writes that project back to the
' slip header, loads the detail grid and then runs the display and total routines. The methods
' share module-level fields (Id_Busta, C_ProgettoRendiconto, PosStart1, PosDgv1, sql).
' Ridimensiona_dettaglio must fill DataGrid1 before the Shown handler scans its rows.
Imports System.Data.SqlClient


Partial Friend Class Gestionebustepagadipendenti_14
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

	Private Sub ImponibileInail_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImponibileInail.KeyPress
		' Only Enter (13) is acted on. An empty base becomes 0, passes through ControllaVirgola by
		' way of ImportoConVirgola, and is shown again with two decimals, so 1234.5 is displayed
		' as 1234.50 plus the culture's separators.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNothing.IsNt(ImponibileInail.Text) Then ImponibileInail.Text = 0
			If IsNothing.IsNt(ImponibileInail.Text) Then ImponibileInail.Text = 0
			ImportoConVirgola = ImponibileInail.Text
			ControllaVirgola(ImportoConVirgola)
			ImponibileInail.Text = FormatNumber(ImportoConVirgola, 2)
			AlInail.Focus()
		End If
	End Sub

	Private Sub ImponibileInps_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImponibileInps.Enter
		' An empty INPS base starts from the gross pay when that is numeric, shown with two
		' decimals; the whole text is then selected so typing overwrites it.
		If IsNothing.IsNt(ImponibileInps.Text) AndAlso IsNumeric(Emolumentolordo.Text) Then ImponibileInps.Text = FormatNumber(Emolumentolordo.Text, 2)
		With ImponibileInps
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub ImponibileInps_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImponibileInps.KeyPress
		' Same Enter handling as the INAIL base, except that focus then moves to AlInps.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNothing.IsNt(ImponibileInail.Text) Then ImponibileInail.Text = 0
			If IsNothing.IsNt(ImponibileInps.Text) Then ImponibileInps.Text = 0
			ImportoConVirgola = ImponibileInps.Text
			ControllaVirgola(ImportoConVirgola)
			ImponibileInps.Text = FormatNumber(ImportoConVirgola, 2)
			AlInps.Focus()
		End If
	End Sub

	Private Sub Eurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter
		With Eurodepositi
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter or Tab accepts the amount. Empty, non-numeric or zero text keeps focus with the
		' text selected, so only a numeric non-zero amount enables DescrBusta. OrElse makes sure
		' the comparison with 0 runs only on numeric text.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If Eurodepositi.Text = "" Then
				With Eurodepositi
					.Select(0, Len(.Text))
				End With
				Eurodepositi.Focus()
				Exit Sub
			End If
			If Not IsNumeric(Eurodepositi.Text) OrElse Eurodepositi.Text = 0 Then
				With Eurodepositi
					.Select(0, Len(.Text))
				End With
				Eurodepositi.Focus()
			Else

				ImportoConVirgola = Eurodepositi.Text
				ControllaVirgola(ImportoConVirgola)
				Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
				DescrBusta.Enabled = True
				DescrBusta.Focus()

			End If
		End If
	End Sub

	Private Sub CaricaContiBuste()
		' Account loading for the slip is done entirely by CaricaContiRif.
		CaricaContiRif()
	End Sub


	Private Sub Gestionebustepagadipendenti_Shown(sender As Object, e As EventArgs) Handles Me.Shown
		Errore_Dati = False
		' Translation failures are ignored. After that, L0 resumes at the next statement, so a
		' failing load step never stops the remaining steps.
		On Error Resume Next
		TraduciFormGestionebustepagadipendenti()
		On Error GoTo L0
		' Company combo lists contacts of types 3, 4, 5, 7 and any type above 18, shown by company
		' name.
		sql = "SELECT  * From contatti Where IdTipoAnagrafica = 3 Or " &
			  "IdTipoAnagrafica = 4 Or " &
			  "IdTipoAnagrafica = 7  Or " &
			  "IdTipoAnagrafica = 5 Or " &
			  "IdTipoAnagrafica > 18 ORDER BY NomeSocietà, IdTipoAnagrafica"
		CaricaCB(DataCombo1, sql, "nomesocietà", "idcontatto")
		On Error Resume Next
		CaricaContiIrpef()

		' Carica i combo delle sedi
		CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
		CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
		ComboSede.Text = "Seleziona"
		' When only the competence seat is known, the administrative seat takes its value, and
		' both combos show the city for their seat id.
		If Not IsNothing.IsNt(C_SedeCompetenza) Then
			If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then
				C_SedeAmm = C_SedeCompetenza
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If
			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
		End If
		If UsaSedeAmm() Then
			ComboSedeAmm.Visible = True
			Label6.Visible = True
		Else
			ComboSedeAmm.Visible = False
			Label6.Visible = False
		End If

		' Carica ComboProgetto
		sql = "SELECT ID, TitoloBreve,Description, Type From progetti ORDER BY titolobreve"
		CaricaCB(DcProgetto, sql, "TitoloBreve", "id")

		On Error Resume Next
		Combo1.Items.Add("Debito")
		Combo1.Items.Add("Credito")

		' The reporting project is the highest idprogetto among the accounts used in this slip's
		' detail rows. MAX returns null when the slip has no rows, and the header update is then
		' skipped.
		sql = "SELECT "
		sql = sql & vbCrLf & " max(conti.idprogetto) as Progettorendiconto"
		sql = sql & vbCrLf & " FROM "
		sql = sql & vbCrLf & " bustedettaglio AS T inner join conti on t.idconto = conti.idconto"
		sql = sql & vbCrLf & " where T.idbusta=" & Id_Busta

		rrcd10.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If Not rrcd10.EOF Then
			rrcd10.MoveLast()
			If Not IsNothing.IsNt(rrcd10.Fields("Progettorendiconto").Value) Then
				C_ProgettoRendiconto = rrcd10.Fields("Progettorendiconto").Value
				TblOutput = "update bustetesta  set idprogetto =" & C_ProgettoRendiconto
				TblOutput = TblOutput & " where idbusta=" & Id_Busta
				EseguiSqlComm(TblOutput)
			End If

		End If
		rrcd10.Close()

		' This must run before the loop below, because the loop reads rows of the grid it fills.
		Ridimensiona_dettaglio()

		' Carica Combo pposizionata nel dettaglio

		On Error Resume Next

		If Not IsNothing.IsNt(DataGrid1.Rows.Count) Then
			On Error Resume Next
			' The scroll start and current row are stored for Ridimensiona_dettaglio, which
			' restores them on its next run.
			PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
			PosDgv1 = 0
			PosDgv1 = DataGrid1.CurrentRow.Index
			DataGrid1.Rows(0).Selected = True
			On Error Resume Next
			C_rig = 0

			' A project already found by the query, other than 10000001, is kept. Otherwise the
			' first row with a non-empty IdProg that is not 10000001 decides, so rows holding
			' empty, 7 and 9 give 7. An empty grid skips the loop.
			Do Until C_rig = DataGrid1.Rows.Count
				If IsNothing.IsNt(C_ProgettoRendiconto) Or C_ProgettoRendiconto = 10000001 Then
					C_ProgettoRendiconto = DataGrid1.Rows(C_rig).Cells("IdProg").Value
					DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

				End If
				C_rig = C_rig + 1
			Loop



		End If
		On Error Resume Next
		rrcd1.Close()
		' The project combo shows the title of whichever project was resolved above.
		DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
		CaricaConti()
		On Error Resume Next
		CaricaContiIrpef()
		Visualizza()
		CaricaContiBuste()
		Frame1.Visible = True
		Frame2.Visible = True
		Frame3.Visible = True
		St_TotaleEmolumento()
		Errore_Dati = False

		Visualizza_dettaglio()

		CaricaIrpefTemp()

		DataCombo1.Focus()
		Totale_busta()

		Exit Sub

L0:
		Resume Next

	End Sub

	Private Sub Ridimensiona_dettaglio()
		' The order of the SELECT columns fixes the positional column indices used further down.
		' Adding or moving a column shifts every header, width and visibility setting.
		sql = "SELECT T.idbusta"
		sql = sql & vbCrLf & ", T.IdProgetto"
		sql = sql & vbCrLf & ", P.titolobreve"
		sql = sql & vbCrLf & ", T.IDConto"
		sql = sql & vbCrLf & ", C.NomeConto "
		sql = sql & vbCrLf & ", T.PercentualeProgetto"
		sql = sql & vbCrLf & ", T.EuroDepositi"
		sql = sql & vbCrLf & ", T.Description"
		sql = sql & vbCrLf & ", T.Ref_Nr"
		sql = sql & vbCrLf & ", T.IDConto1"
		sql = sql & vbCrLf & ", gruppicoge.IDGruppo "
		sql = sql & vbCrLf & ", gruppicoge.BudgetItem"
		sql = sql & vbCrLf & ", gruppicoge.Dettagli"
		sql = sql & vbCrLf & ", T.id"
		sql = sql & vbCrLf & ",T.idprogettoadmin "
		sql = sql & vbCrLf & " FROM "
		sql = sql & vbCrLf & "  bustedettaglio AS T "
		' LEFT JOINs keep detail rows whose account, project or CoGe group is missing, showing
		' nulls for those fields.
		sql = sql & vbCrLf & " LEFT JOIN  Conti AS C ON T.IDConto = C.IdConto"
		sql = sql & vbCrLf & " LEFT JOIN  Progetti AS P ON T.IdProgetto = P.ID "
		sql = sql & vbCrLf & " left JOIN  gruppicoge   ON C.idGruppoCoge = gruppicoge.IDGruppo "
		sql = sql & vbCrLf & " where T.idbusta=" & Id_Busta
		Apri_Cs()
		Dim dt1 As New DataTable
		Command01 = cs.CreateCommand()
		Command01.CommandText = sql
		' The query text is kept in StringaExportDataGrid1 together with the loaded grid.
		StringaExportDataGrid1 = Command01.CommandText
		dt1.Clear()
		dt1.Load(Command01.ExecuteReader())

		Command01.Dispose()
		DataGrid1.InitializeLifetimeService()

		Dim dv1 As BindingSource = New BindingSource(dt1, Nothing)
		DataGrid1.ReadOnly() = False
		DataGrid1.DataSource = dv1

		If Not DataGrid1.DataSource Is Nothing Then
			For Each c As DataGridViewColumn In DataGrid1.Columns
				' Every column header gets an auto-filter cell, so users can filter the grid by
				' column values.
				c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
				c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next
		End If
		DataGrid1.RowTemplate.Height = 19
		' The connection is closed once the rows are in the DataTable. The grid stays bound to
		' that in-memory table.
		Cs_close(cs, Command01)
		DataGrid1.ReadOnly = True
		' Under Resume Next, an index that is out of range is skipped silently instead of stopping
		' the layout.
		On Error Resume Next
		' Hidden columns: 0 idbusta, 1 IdProgetto, 3 IDConto, 5 PercentualeProgetto, 9 IDConto1,
		' 10 IDGruppo and 13 id. Column 6 is the euro amount, right-aligned.
		DataGrid1.Columns(0).Visible = False
		DataGrid1.Columns(1).Visible = False
		DataGrid1.Columns(2).HeaderText = "Progetto"
		DataGrid1.Columns(2).Width = 150
		DataGrid1.Columns(3).Visible = False
		DataGrid1.Columns(4).HeaderText = "Budget item"
		DataGrid1.Columns(4).Width = 250
		DataGrid1.Columns(5).HeaderText = "% Progetto"
		DataGrid1.Columns(5).Visible = False
		DataGrid1.Columns(5).DefaultCellStyle.Format = "#,##0.00"
		DataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"
		DataGrid1.Columns(6).HeaderText = "     €"
		DataGrid1.Columns(6).Width = 90
		DataGrid1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGrid1.Columns(7).HeaderText = "Descrizione"
		DataGrid1.Columns(7).Width = 250
		DataGrid1.Columns(8).Visible = True
		DataGrid1.Columns(8).Width = 200
		DataGrid1.Columns(9).Visible = False
		DataGrid1.Columns(10).Visible = False
		DataGrid1.Columns(11).Width = 90
		DataGrid1.Columns(11).HeaderText = "Piano Conti"
		DataGrid1.Columns(12).HeaderText = "Descrizione Conto"
		DataGrid1.Columns(12).Width = 220
		DataGrid1.Columns(13).Visible = False
		On Error Resume Next
		DataGrid1.Columns(14).Visible = False
		' With the fifteen selected columns, these are again indices 13 and 14.
		DataGrid1.Columns(DataGrid1.Columns.Count - 2).Visible = False
		DataGrid1.Columns(DataGrid1.Columns.Count - 1).Visible = False
		DataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"
		On Error Resume Next
		DataGrid1.Rows(0).Selected = False
		' Restores the scroll start and the selected row saved in PosStart1 and PosDgv1, clearing
		' the default selection first.
		If Not IsNothing.IsNt(PosDgv1) Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If


	End Sub


End Class
