' Maintains the list of local-charge contra accounts for the current state, kept in
' BustePagaLocoLocalCharges. Each row holds a description and an account picked from the
' budget-item combo. On load the form takes C_IdStato from the current office, fills the grid and
' the combo, and warns when the state has too many rows. Committing an account in the combo, or
' pressing Enter or Tab there once an account is set, calls Salvataggio, which inserts or updates
' a row and then reloads the grid. Double-clicking a row loads it for editing, and a confirmed
' delete removes the current row. Closing the form runs AggiornaRighe before returning to the
' previous form.
Option Explicit On
Imports ADODB
Friend Class LocalStaffBasicTable
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Key of the row being edited. Salvataggio takes the AddNew branch when IsNt holds for it.
	''' Load, a successful save and Cancella all set it back to 0.
	''' </summary>
	Dim Id_Autonumber As Double
	Dim Command As SqlClient.SqlCommand = New SqlClient.SqlCommand
	''' <summary>
	''' Receives the SQL text of the query that last filled DataGrid1.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	
	Dim C_IdTipo As Double
	Dim C_ContoCosto As Double
	Dim C_IdStato As Double
	Dim valida As Boolean
	Dim elenco As New DataTable
	
	Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

	''' <summary>
	''' Warns once if any idsede group of the current state has more than five rows. For example,
	''' six rows in state 12 with idsede 0 form one group with Conta 6, so the query returns a row
	''' and the warning shows. With five rows no group qualifies.
	''' </summary>
	Private Sub ControllaRighe()
		On Error Resume Next
		
		sql = " select"
		sql = sql & vbCrLf & " Count(idautonumber) as Conta , "
		sql = sql & vbCrLf & " BustePagaLocoLocalCharges.idsede , "
		sql = sql & vbCrLf & " BustePagaLocoLocalCharges.idstato "
		
		sql = sql & vbCrLf & " from "
		sql = sql & vbCrLf & " BustePagaLocoLocalCharges"
		sql = sql & vbCrLf & " where BustePagaLocoLocalCharges.idstato = " & C_IdStato
		
		sql = sql & vbCrLf & " group by "
		sql = sql & vbCrLf & " BustePagaLocoLocalCharges.idsede , "
		sql = sql & vbCrLf & " BustePagaLocoLocalCharges.idstato "
		
		sql = sql & vbCrLf & " having Count(idautonumber) > 5"
		
		Dim rs As New Recordset
		With rs
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			' A single returned group is enough to show the warning; how many groups came back is
			' not counted.
			If .EOF = False Then
				MsgBox(S_Warn5Righe)
			End If
			
			.Close()
			
		End With
		
	End Sub
	
	
	''' <summary>
	''' Writes the description and account into BustePagaLocoLocalCharges and reports failure
	''' through the shared Errore flag, which callers test before calling Azzera.
	''' </summary>
	Private Sub Salvataggio()
		
		' Errore stays True when the description or account is missing, so the calling handler
		' skips clearing the fields and the user's input is kept.
		Errore = True
		If IsNt(Me.Descrizione.Text) Then
			Exit Sub
		End If
		
		If IsNt(C_ContoCosto) Then
			Exit Sub
		End If
		
		Errore = False
		
		If IsNt(Id_Autonumber) Then
			
			sql = "select * from BustePagaLocoLocalCharges "
			
			rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			
			rrcd1.AddNew()
		Else
			' Opens only the row whose key was loaded by Visualizza, then moves to it so the field
			' assignments below land on that row.
			sql = "select * from BustePagaLocoLocalCharges  where idautonumber=" & Id_Autonumber
			rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			rrcd1.MoveFirst()
			
		End If

		On Error Resume Next
		
		With rrcd1
			.Fields("descrizione").Value = Descrizione.Text
			.Fields("idconto").Value = C_ContoCosto
			' Every row saved here gets idsede 0, so ControllaRighe's grouping by idsede sees one
			' group per state.
			.Fields("idsede").Value = 0

			' After a double-click C_IdStato holds the row's own state; otherwise Azzera or Load
			' set it to the current office's state.
			If Not IsNt(C_IdStato) Then
				.Fields("IdStato").Value = C_IdStato
			End If
		End With
		
		rrcd1.Update()
		' With On Error Resume Next active, a failed Update shows up only here. The pending edit
		' is cancelled and the recordset closed, so the next save can reopen it.
		If Err.Number <> 0 Then
			MsgBox(Err.Description)
			Errore = True
			rrcd1.CancelUpdate()
			Close_rrcd()
			Exit Sub
		End If
		
		Close_rrcd()
		
		' Clears the key so the next save inserts a new row unless another row is double-clicked
		' first.
		Id_Autonumber = 0
		On Error Resume Next
		Ridimensiona()
		
		ControllaRighe()
		
	End Sub

    Private Sub DcCombo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo.Enter

        With DcCombo
            .Select(0, Len(.Text))

        End With
    End Sub

    ''' <summary>
    ''' A selection from the list saves immediately. The account is stored as a Double, and the
    ''' combo text is set to the chosen item's display text before saving.
    ''' </summary>
    Private Sub DcCombo_SelectionChangeCommitted(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DcCombo.SelectionChangeCommitted

        If DcCombo.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_ContoCosto = CDbl(DcCombo.SelectedValue)

        DcCombo.Text = DcCombo.GetItemText(DcCombo.SelectedItem)

        Salvataggio()
        If Errore Then
            Exit Sub
        End If
        Azzera()

        Descrizione.Focus()

    End Sub

    Private Sub DcCombo_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCombo.KeyPress
        ' Character codes 13 and 9 are Enter and Tab. They save only when an account has already
        ' been chosen, so a bare Enter in an empty combo does nothing.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If Not IsNt(C_ContoCosto) Then
                Salvataggio()

                If Errore Then
                    Exit Sub
                End If

                Azzera()

                Descrizione.Focus()
            End If
        End If


    End Sub


    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        If MsgBox(S_Delete, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then

            ' Cancella may exit without deleting, for example when there are no rows or the user
            ' lacks delete rights; the grid is refreshed and the fields cleared either way.
            Cancella()

            On Error Resume Next
            Ridimensiona()
            Azzera()

        End If

    End Sub


    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        With Descrizione
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter or Tab in the description moves focus to the account combo. The key is then written
    ''' back unchanged, and it is marked handled only when its code is 0.
    ''' </summary>
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            DcCombo.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub LocalStaffBasicTable_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' Errors are ignored here, so a failure while pushing rows does not stop Back_Form from
        ' running.
        AggiornaRighe()
        Back_Form()
    End Sub
	
	''' <summary>
	''' Runs on close. Exits early when IsNt(C_IdStato) holds; Azzera restores C_IdStato to the current
	''' state after each save and delete.
	''' </summary>
	Private Sub AggiornaRighe()
		On Error Resume Next

		If IsNt(C_IdStato) Then
			Exit Sub
		End If
		
		
		sql = " select"
		sql = sql & vbCrLf & " * "
		sql = sql & vbCrLf & " from "
		sql = sql & vbCrLf & " BustePagaLocoLocalCharges"
		sql = sql & vbCrLf & " where BustePagaLocoLocalCharges.idstato = " & C_IdStato
		
		Dim rs As New Recordset
		With rs
			' Nothing is copied to BustePagaStd2024 when the state has no local-charge rows.
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If .EOF Then
				.Close()
				Exit Sub
			End If
			
			.Close()
		End With
		
	    ' For the current office, every Bustetesta row with nonzero IrpefLorda has that amount
	    ' moved into Oneri0. For example, IrpefLorda 150 becomes Oneri0 150, with IrpefLorda and
	    ' IrpefNetta set to 0.
	    sql = " select"
	    sql = sql & vbCrLf & " * "
	    sql = sql & vbCrLf & " from "
	    sql = sql & vbCrLf & " Bustetesta  "
	    sql = sql & vbCrLf & " where idsede = " & F_sede
	    sql = sql & vbCrLf & " and not IrpefLorda = 0"
		
		With rs
			' From here on, any error resumes at the statement after the failing one, so one bad
			' row does not stop the loop or the insert.
			On Error GoTo ERR_piede
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			
			Do Until .EOF
				
				.Fields("Oneri0").Value = .Fields("IrpefLorda").Value
				.Fields("IrpefLorda").Value = 0
				.Fields("IrpefNetta").Value = 0
				.Update()
				.MoveNext()
			Loop
			.Close()
		End With
		
		' Each local-charge row of the current state is inserted with the account as IdContoA, its
		' description, its state, IdTipoAnagrafica 7, and zeros for IdHq, IdContoD, IdGruppoD and
		' QuotaOng.
		sql = " INSERT INTO BustePagaStd2024"
		sql = sql & vbCrLf & "            ( IdHq "
		sql = sql & vbCrLf & "            , IdContoD "
		sql = sql & vbCrLf & "            , IdGruppoD "
		sql = sql & vbCrLf & "            , IdContoA "
		sql = sql & vbCrLf & "            , Description "
		sql = sql & vbCrLf & "            , QuotaOng "
		sql = sql & vbCrLf & "            , IdStato "
		sql = sql & vbCrLf & "            , IdTipoAnagrafica )"
		sql = sql & vbCrLf & "      SELECT"
		
		sql = sql & vbCrLf & "             0"
		sql = sql & vbCrLf & "            , 0"
		sql = sql & vbCrLf & "            , 0"
		
		sql = sql & vbCrLf & "            , Blc.IdConto "
		sql = sql & vbCrLf & "            , BLC.descrizione"
		sql = sql & vbCrLf & "            , 0"
		sql = sql & vbCrLf & "            , idStato"
		sql = sql & vbCrLf & "            , 7"

		sql = sql & vbCrLf & " from  BustePagaLocoLocalCharges BLC"
		' The NOT EXISTS check on IdTipoAnagrafica 7, IdContoA and IdStato is what keeps repeated
		' closes from inserting the same pair twice.
		sql = sql & vbCrLf & " WHERE NOT EXISTS (SELECT IdContoA From BustePagaStd2024"
		
		sql = sql & vbCrLf & "                      WHERE IdTipoAnagrafica = 7"
		sql = sql & vbCrLf & "                      AND IdContoA = BLC.IdConto"
		sql = sql & vbCrLf & "                      AND IdStato = BLC.IdStato)"
		sql = sql & vbCrLf & " AND BLC.IdStato = " & C_IdStato
		
		sql = sql & vbCrLf & " order by IdStato"

		cn.Execute(sql)
		
		Exit Sub
		
ERR_piede: 
		Resume Next
		
	End Sub
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Me.Close()
	End Sub
	
	Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
		Visualizza()
		
		Descrizione.Focus()
	End Sub
	
	''' <summary>
	''' Order matters here: the state must be set before Ridimensiona and ControllaRighe, which both
	''' filter on C_IdStato.
	''' </summary>
	Private Sub LocalStaffBasicTable_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		TraduciFormLocalStaffBasicTable()
		
		C_IdStato = F_StatoSede(F_sede)
		
		Ridimensiona()
		
		Id_Autonumber = 0
		
		ControllaRighe()
		
		On Error Resume Next
		
		' Loads accounts under idmastro 2, leaving out any whose contoreport ends in a dot
		' followed by one to five zeros. For example, 3.00 is excluded while 3.01 is kept.
		sql = "select idconto,nomeconto from conti where idmastro =2 and not contoreport like '%.0' "
		sql = sql & vbCrLf & " and not contoreport like '%.00'"
		sql = sql & vbCrLf & " and not contoreport like '%.000'"
		sql = sql & vbCrLf & " and not contoreport like '%.0000'"
		sql = sql & vbCrLf & " and not contoreport like '%.00000'"
		sql = sql & vbCrLf & " order by nomeconto"
		CaricaCB(DcCombo, sql, "Nomeconto", "IdConto")

		On Error Resume Next
		
	End Sub
	
	''' <summary>
	''' Reloads DataGrid1 with the current state's rows, joining account and state names, ordered by
	''' description.
	''' </summary>
	Private Sub Ridimensiona()
		
		sql = " select"
		sql = sql & vbCrLf & " BustePagaLocoLocalCharges.IdAutonumber, "
	    sql = sql & vbCrLf & " BustePagaLocoLocalCharges.Descrizione,"
		sql = sql & vbCrLf & " conti.NomeConto, "
		sql = sql & vbCrLf & " Stati.DescStato , "
		sql = sql & vbCrLf & " BustePagaLocoLocalCharges.idConto , "
		sql = sql & vbCrLf & " BustePagaLocoLocalCharges.idsede , "
		sql = sql & vbCrLf & " BustePagaLocoLocalCharges.idstato "
		sql = sql & vbCrLf & " from "
		sql = sql & vbCrLf & " BustePagaLocoLocalCharges "
        sql = sql & vbCrLf & " left join conti on conti.idconto = BustePagaLocoLocalCharges.idconto"
        sql = sql & vbCrLf & " left join stati on stati.idstato = BustePagaLocoLocalCharges.idstato"
        sql = sql & vbCrLf & " where BustePagaLocoLocalCharges.idstato = " & C_IdStato
		sql = sql & vbCrLf & " order by "
		sql = sql & vbCrLf & " BustePagaLocoLocalCharges.Descrizione"
		
		
		
		Apri_Cs()
		Dim rsTable As New DataTable
		
		Command = cs.CreateCommand
		Command.CommandText = sql
		StringaExportDataGrid1 = Command.CommandText
		rsTable.Clear()
		rsTable.Load(Command.ExecuteReader)
		
		Command.Dispose()
		
		DataGrid1.InitializeLifetimeService()
		' The grid binds to a BindingSource over a fresh DataTable, so each call replaces the
		' previous data instead of merging into it.
		Dim MyViewSEFC As BindingSource = New BindingSource(rsTable, Nothing)
		
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = MyViewSEFC
		
		If Not DataGrid1.DataSource Is Nothing Then
			For Each c As DataGridViewColumn In DataGrid1.Columns
				' Wraps each header cell in an auto-filter header cell while keeping the existing
				' one.
				c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
				c.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next
		End If
		DataGrid1.RowTemplate.Height = 19
		
		Cs_close(cs, Command)
		DataGrid1.ReadOnly = True
		
		On Error Resume Next
		For i = 0 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns.Item((i)).ReadOnly = True
		Next 
		
        ' Columns are set by position, so this depends on the SELECT order: the key is hidden,
        ' description, account name and state name are shown, and the trailing id columns are
        ' hidden but still read by Visualizza by name.
        DataGrid1.Columns.Item(0).Visible = False
        DataGrid1.Columns.Item(1).Width = 330
        DataGrid1.Columns.Item(2).Width = 300
        DataGrid1.Columns.Item(3).Width = 140

		For i = 4 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns.Item((i)).Visible = False
		Next 
		
		
		DcCombo.Text = ""
		
		Exit Sub
		
ERR_ridi: 
		MsgBox(Err.Description)
		
		Resume Next
	End Sub
	
	Private Sub Azzera()
		Descrizione.Text = ""
		' Also restores C_IdStato to the current state, which Ridimensiona, ControllaRighe and AggiornaRighe filter on.
		C_ContoCosto = 0
		C_IdStato = F_StatoSede(F_sede)
	End Sub
	
	''' <summary>
	''' Copies the current grid row into the editing fields and shared variables so the next save
	''' updates that row.
	''' </summary>
	Private Sub Visualizza()
		If IsNt(DataGrid1.Rows.Count) Then
			Exit Sub
		End If
		
		Id_Autonumber = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value)
		
		Dim Gg As Boolean = IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("descrizione").Value)
		If Not Gg Then
			Descrizione.Text = CStr(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("descrizione").Value)
		End If
		
		C_ContoCosto = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value)
		' Taking the state from the row keeps an edited row in its own state; Azzera restores the
		' office's state afterwards.
		C_IdStato = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStato").Value)

        ' The combo shows the account name looked up from conti by the row's idconto.
        DcCombo.Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoCosto)


    End Sub
	
	Private Sub Cancella()
		
		If IsNt(DataGrid1.Rows.Count) Then
			Exit Sub
		End If
		
		
		' Deletion needs the AB_Cancella permission; without it a message is shown and nothing is
		' removed.
		If Not AB_Cancella Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		
		' Deletes the row under the grid's current cell, which may differ from the row last loaded
		' by Visualizza.
		Id_Autonumber = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value)
		
		sql = "delete from BustePagaLocoLocalCharges where idautonumber = " & Id_Autonumber
		EseguiSqlComm(sql)
		
		Id_Autonumber = 0
		
	End Sub
	
	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next
		If DataGrid1 Is Nothing Then
			Exit Sub
		End If
		
		
		' F12 sets every row, and the template for new rows, back to the 19-pixel height used by
		' Ridimensiona.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
		Else
			
		End If
		
		
	End Sub
	
	
	''' <summary>
	''' Sets the label texts from Id_LinguaClient. Any code other than EN, ES, PO or FR falls
	''' through to the Italian texts.
	''' </summary>
	Private Sub TraduciFormLocalStaffBasicTable()

		On Error Resume Next
		Select Case Id_LinguaClient
			
			Case "EN"
				Label1.Text = "Description"
				Label21.Text = "Local Staff - Local Charges Contra Account"
				Label7.Text = "Budget Item"
			Case "ES"
				Label1.Text = "Descripción"
				Label21.Text = "Personal local - Entrar Rubros Cargos Locales"
				Label7.Text = "Artículos presupuestarios"
			Case "PO"
				Label1.Text = "Descrição"
				Label21.Text = "Staff local - contrapartida Despesas local"
				Label7.Text = "Itens de orçamento"
			Case "FR"
				Label1.Text = "Description"
				Label21.Text = "Le personnel local - contrepartie Charges Locale"
				Label7.Text = "Postes budgétaires"
			Case Else
				Label1.Text = "Descrizione"
				Label21.Text = "Local Staff - Contropartite Oneri Locali"
				Label7.Text = "Budget Item"
		End Select
	End Sub
	
End Class
