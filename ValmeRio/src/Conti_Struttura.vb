' Keeps the ContiOneriStruttura list, a set of account groups taken from gruppicoge rows with
' idmacro 4 and number other than '0'. The combo box offers only groups not yet in the list.
' Choosing one, or pressing Enter or Tab, runs Salvataggio, and Azzera then reloads the combo
' while Ridimensiona refills the grid. Double-clicking a grid row runs Visualizza, which loads
' that row's id and group into C_Autonumber and C_Gruppo, so the next save updates that row
' instead of adding one. The errore flag tells each caller whether the save failed and Azzera must
' be skipped.
Option Strict Off
Option Explicit On
#Region "Imports"
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Drawing.Printing
#End Region

Friend Class Conti_Struttura
    Inherits System.Windows.Forms.Form

	Public WithEvents Elenco As DataTable = New DataTable
	Dim Command02 As SqlCommand = New SqlCommand
	''' <summary>
	''' PosDgv2 and PosStart2 hold the selected row and the first visible row as recorded by
	''' Visualizza, so Ridimensiona can restore both after a reload.
	''' </summary>
	Private PosDgv2 As Integer
	Private PosStart2 As Integer
	Private StringaExportDataGrid2 As String
	Private Absolute_Position As Integer

	''' <summary>
	''' C_Gruppo is the group to save or delete. It is set back to 0 after every save, delete and
	''' reset.
	''' </summary>
	Private C_Gruppo As Double
	''' <summary>
	''' C_Autonumber is the id of the row being edited. When IsNt judges it empty, Salvataggio adds
	''' a new row instead of opening the existing one.
	''' </summary>
	Private C_Autonumber As Double

	Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

	Private Sub Salvataggio()


		' A save without a group is refused, and errore is set so the caller skips Azzera.
		If IsNt(C_Gruppo) Then
			MsgBox(S_MancaConto)
			errore = True
			GoTo errorHandler
		End If

		If IsNt(C_Autonumber) Then
			TblInput = "select * from ContiOneriStruttura"
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.AddNew()
		Else
			TblInput = "select * from ContiOneriStruttura   where id=" & C_Autonumber
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		End If

		rrcd1.Fields("IdGruppo").Value = C_Gruppo

		rrcd1.Update()


		' Clearing both values stops a later save from writing to this same row again.
		C_Gruppo = 0
		C_Autonumber = 0
		DataCombo1.Text = "Seleziona"

		Close_rrcd()

		' From here on errors are ignored, so a failed grid refresh does not undo or report the
		' save.
		On Error Resume Next


		Ridimensiona()
		Exit Sub
errorHandler:
		errore = True
	End Sub

	''' <summary>
	''' Deleting needs AB_Cancella. The delete matches on idgruppo, so every row with that group
	''' goes, not only the selected id.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		If AB_Cancella = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		If IsNt(C_Gruppo) = False Then
			If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
				EseguiSqlComm("delete from ContiOneriStruttura  where idgruppo = " & C_Gruppo)
			End If
		End If

		C_Gruppo = 0
		C_Autonumber = 0
		On Error Resume Next
		Ridimensiona()
		Visualizza()
		Azzera()
	End Sub
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		' errore is cleared first, so only a failure in this save stops the reset.
		errore = False
		Salvataggio()
		If errore = False Then Azzera()
	End Sub
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

		Me.Close()

	End Sub

	''' <summary>
	''' Inserts every qualifying gruppicoge group in one statement. NOT EXISTS skips groups already
	''' listed, so a second click adds nothing.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub

		sql = "INSERT INTO ContiOneriStruttura "
		sql += vbCrLf & " (IdGruppo)"
		sql += vbCrLf & " SELECT     IdGruppo"
		sql += vbCrLf & " From gruppicoge"
		sql += vbCrLf & " WHERE     (Idmacro=4 )  and not number = '0' "
		sql += vbCrLf & " AND (NOT EXISTS"
		sql += vbCrLf & " (SELECT     IdGruppo"
		sql += vbCrLf & " From ContiOneriStruttura "
		sql += vbCrLf & " WHERE      ContiOneriStruttura.idgruppo = gruppicoge.IdGruppo "
		sql += vbCrLf & "))"
		EseguiSqlComm(sql)

		On Error Resume Next
		Azzera()
	End Sub

	''' <summary>
	''' Pressing Delete clears the chosen group, so a following Enter or Tab saves nothing.
	''' </summary>
	Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
			C_Gruppo = 0
		Else
		End If
	End Sub
	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
		' Enter (13) or Tab (9) saves the current group. Nothing happens when no group is chosen.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If IsNt(C_Gruppo) = True Then
				Exit Sub
			End If
			errore = False
			Salvataggio()
			If errore = False Then Azzera()
		End If
	End Sub

	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted

		If DataCombo1.SelectedValue Is Nothing Then
			Exit Sub
		End If

		' Picking an item saves it at once. The combo text is set to the item's display text
		' before the save resets it.
		C_Gruppo = DataCombo1.SelectedValue
		DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
		errore = False
		Salvataggio()
		If errore = False Then Azzera()

	End Sub

	Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick
		Visualizza()
	End Sub


	Private Sub Conti_Struttura_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		TraduciFormConti_Struttura()

		On Error Resume Next
		' This is the same query Azzera uses, so the combo never offers a group that is already in
		' the list.
		sql = "SELECT idGruppo as IdConto, BudgetItem + ' ' + Dettagli as nomeconto "
		sql += vbCrLf & " FROM gruppicoge  "
		sql += vbCrLf & " where idmacro=4  and not number = '0' "
		sql += vbCrLf & " and not exists (select idgruppo from ContiOneriStruttura C"
		sql += vbCrLf & " where c.idgruppo = gruppicoge.idgruppo)"
		sql += vbCrLf & " order by BudgetItem + ' ' + Dettagli"
		CaricaCB(DataCombo1, sql, "nomeconto", "idconto")

		On Error Resume Next
		On Error Resume Next
		Ridimensiona()

	End Sub


	''' <summary>
	''' Reloads the grid from a join with gruppicoge to get BudgetItem and Dettagli. ID and idgruppo
	''' stay in the table but are hidden as columns 0 and 3, and Visualizza still reads them by
	''' name.
	''' </summary>
	Private Sub Ridimensiona()

		On Error Resume Next

		TblInput = "SELECT "
		TblInput += " ContiOneriStruttura.ID,"
		TblInput += " BudgetItem, "
		TblInput += " Dettagli, "
		TblInput += " ContiOneriStruttura.idgruppo"
		TblInput += " FROM "
		TblInput += " ContiOneriStruttura  inner JOIN  "
		TblInput += " gruppicoge ON ContiOneriStruttura.Idgruppo = gruppicoge.Idgruppo"
		TblInput += " order by"
		TblInput += " BudgetItem "


		Apri_Cs()


		Elenco = New DataTable
		Command02 = cs.CreateCommand()
		Command02.CommandText = TblInput


		StringaExportDataGrid2 = Command02.CommandText
		Elenco.Clear()

		Elenco.Load(Command02.ExecuteReader())

		Command02.Dispose()

		DataGrid2.InitializeLifetimeService()
		Dim bSrc As New BindingSource(Elenco, Nothing)


		DataGrid2.ReadOnly = False
		DataGrid2.DataSource = bSrc


		If Not DataGrid2.DataSource Is Nothing Then
			For Each column As DataGridViewColumn In DataGrid2.Columns
				' Each header gets an auto-filter cell wrapping its current header.
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next
		End If

		DataGrid2.RowTemplate.Height = 19

		' The connection is closed once the reader has been loaded, and the grid keeps showing the
		' DataTable copy.
		Cs_close(cs, Command02)

		DataGrid2.ReadOnly = True
		DataGrid2.Columns(0).Visible = False

		DataGrid2.Columns(1).Width = 90
		DataGrid2.Columns(2).Width = 480

		DataGrid2.Columns(3).Visible = False

		For i = 0 To DataGrid2.Columns.Count - 1
			DataGrid2.Columns(i).ReadOnly = True
		Next

		On Error Resume Next
		' Restores the view. If Visualizza recorded row 12 with row 5 at the top, the grid scrolls
		' to 5 and selects 12. If a delete made either index invalid, the error is ignored.
		If IsNt(PosDgv2) = False Then

			DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
			DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid2.Rows(0).Selected = False
			DataGrid2.Rows(PosDgv2).Selected = True

		End If

	End Sub


	''' <summary>
	''' Clears the edit state and reloads the combo, so a group that was just saved drops out of the
	''' choices. Then it refreshes the grid.
	''' </summary>
	Private Sub Azzera()

		C_Autonumber = 0
		C_Gruppo = 0
		DataCombo1.Text = ""


		sql = "SELECT idGruppo as IdConto, BudgetItem + ' ' + Dettagli as nomeconto "
		sql += vbCrLf & " FROM gruppicoge  "
		sql += vbCrLf & " where idmacro=4  and not number = '0' "
		sql += vbCrLf & " and not exists (select idgruppo from ContiOneriStruttura C"
		sql += vbCrLf & " where c.idgruppo = gruppicoge.idgruppo)"
		sql += vbCrLf & " order by BudgetItem + ' ' + Dettagli"
		CaricaCB(DataCombo1, sql, "nomeconto", "idconto")

		On Error Resume Next
		Ridimensiona()

	End Sub

	Private Sub Visualizza()

		If IsNt(DataGrid2.Rows.Count) Then
			Exit Sub
		End If

		On Error Resume Next
		' Remembers the scroll and the selection so that later reloads can return to this row.
		PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
		PosDgv2 = 0
		PosDgv2 = DataGrid2.CurrentRow.Index
		Absolute_Position = DataGrid2.CurrentRow.Index

		With DataGrid2.Rows(DataGrid2.CurrentRow.Index)

			On Error Resume Next
			' Reads the hidden columns by name, so renaming them in the query would leave both
			' values unset, and the error would be ignored.
			C_Autonumber = .Cells.Item("id").Value
			C_Gruppo = .Cells.Item("IdGruppo").Value

			If IsNt(C_Gruppo) = False Then
				' The combo text is looked up again from gruppicoge by group instead of being
				' taken from the grid cells.
				DataCombo1.Text = CaricaValore("gruppicoge", "budgetitem + ' ' + dettagli", "idgruppo", C_Gruppo)
			End If
			DataCombo1.Focus()
		End With

	End Sub

	Private Sub Conti_Struttura_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Back_Form()
	End Sub

	Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
		On Error Resume Next
		If DataGrid2 Is Nothing Then Exit Sub

		' F12 sets every row, and the template used for new rows, back to a height of 19.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then

			DataGrid2.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid2.Rows
				r.Height = 19
			Next
		Else

		End If
	End Sub
	Private Sub TraduciFormConti_Struttura()
		On Error Resume Next
		' Sets localized captions for EN, ES, PO and FR. Any other language code gets the Italian
		' captions.
		Select Case Id_LinguaClient
			Case "EN"
				Command5.Text = "Upload All Accounts"
				Label1.Text = "Account"
				Label21.Text = "Account management own costs"
			Case "ES"

				Command5.Text = "Sube Todos los Condes"
				Label1.Text = "Cuenta"
				Label21.Text = "Gestión de cuenta Costes de estructura "
			Case "PO"
				Command5.Text = "Carregar todas as contagens"
				Label1.Text = "Conta"
				Label21.Text = "gerenciamento de sCustos de estrutura"

			Case "FR"
				Command5.Text = "Ajouter tous les comptes"
				Label1.Text = "Compte"
				Label21.Text = "Coûts de structure de gestion de compte"

			Case Else

				Command5.Text = "Carica Tutti i Conti"
				Label1.Text = "Conto"
				Label21.Text = "Gestione conti oneri di struttura"

		End Select
	End Sub

End Class
