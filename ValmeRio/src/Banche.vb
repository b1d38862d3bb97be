' Maintains the BancheSedi table, which links accounts in conti to their bank details (ABI, CAB,
' CIN, current account, IBAN, SWIFT, holder, advances flag) and to a site, project and currency.
' On load the form syncs BancheSedi with the qualifying conti rows, fills four lookup combos and
' builds a filterable grid through Ridimensiona. Double-clicking a row loads it into the edit
' fields through Visualizza. Enter or Tab then walks the fields in a fixed chain that ends at the
' currency combo, whose commit runs Salvataggio, then Azzera and a grid reload. The grid also
' accepts in-place edits of the bank columns, which CellEndEdit writes back one cell at a time.
' The ids C_Conto, C_Sede, C_Progetto and C_Valuta and the module-level recordset rrcd1 are shared
' by all these paths.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports ADODB
Friend Class Banche
	Inherits System.Windows.Forms.Form
	Private C_Stato As Double
	''' <summary>
	''' Account id of the record being edited. It is the key for Salvataggio, the filter applied by
	''' Ridimensiona and the gate for saving and deleting. It is set from DataCombo1 or a grid row
	''' and reset to 0 by Azzera.
	''' </summary>
	Private C_Conto As Double
	''' <summary>
	''' Reused on every grid reload: Ridimensiona replaces it with cs.CreateCommand and disposes it
	''' once the rows are read.
	''' </summary>
	Private Command As New Data.SqlClient.SqlCommand
	''' <summary>
	''' Holds the SQL text of the last grid query.
	''' </summary>
	Private StringaExportDataGrid1 As String
	Dim id As Integer
	Private C_Sede As Double
	Private C_Progetto As Double
	Private C_Valuta As Double
	''' <summary>
	''' Index of the row last double-clicked. Ridimensiona scrolls back to it and reselects it after
	''' every reload.
	''' </summary>
	Dim pos As Double
	''' <summary>
	''' True when the loaded row's IdGruppi ends in ".1". Only then does Iban_KeyPress split a typed
	''' IBAN into CIN, ABI, CAB and account number.
	''' </summary>
	Dim ITA As Boolean
	''' <summary>
	''' Set by Salvataggio when Update raises an error. Callers read it to keep the form's contents
	''' instead of clearing them.
	''' </summary>
	Dim SalvataggioFallito As Boolean
	''' <summary>
	''' Upserts the BancheSedi row for C_Conto. It opens a keyset, pessimistically locked recordset
	''' on that id, adds a record when none exists and copies every edit field into it. Errors are
	''' resumed throughout, so a failure is seen only through the check after Update.
	''' </summary>
	Private Sub Salvataggio()
		On Error Resume Next
		SalvataggioFallito = False
		' With no account chosen nothing is written and SalvataggioFallito stays False.
		If IsNothing.IsNt(C_Conto) Then Exit Sub
		
		rrcd1.Open("select * from BancheSedi where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' EOF right after opening means the account has no row yet. AddNew lets the same field
		' assignments below fill either a new record or the existing one.
		If rrcd1.EOF = True Then
			rrcd1.AddNew()
		End If
		
		On Error Resume Next
		With rrcd1
			.Fields("idconto").Value = C_Conto
			.Fields("NomeConto").Value = Banca.Text
			.Fields("Abi").Value = Abi.Text
			.Fields("Cab").Value = Cab.Text
			.Fields("Cin").Value = Cin.Text
			.Fields("ccorrente").Value = Ccorrente.Text
			.Fields("idprogetto").Value = C_Progetto
			.Fields("idsede").Value = C_Sede
			.Fields("IdValuta").Value = C_Valuta
			' IdStato is not entered on the form. It is read from the ElencoSedi row of the chosen
			' site, so the bank row follows that site's state.
			.Fields("IdStato").Value = CaricaValore("ElencoSedi", "idStato", "IdSede", C_Sede)
            .Fields("IBAN").Value = Iban.Text
            .Fields("Swift").Value = Swift.Text
            .Fields("Intestatario").Value = Intestatario.Text
            ' The checkbox is stored as 1 when ticked and 0 otherwise.
            If CheckBox1.CheckState = CheckState.Checked Then
                .Fields("ContoAnticipi").Value = 1
            Else
                .Fields("ContoAnticipi").Value = 0
            End If
            ' Clearing Err right before Update makes the check below reflect only Update, not an
            ' earlier error resumed during the field assignments.
            Err.Clear()
            .Update()
            If Err.Number <> 0 Then
                SalvataggioFallito = True
                MsgBox(Err.Description)
                ' Cancelling the pending edit lets Close below succeed. rrcd1 is then left closed,
                ' which CellEndEdit needs because it opens the same recordset object.
                If .EditMode <> EditModeEnum.adEditNone Then .CancelUpdate()
            End If
			.Close()
		End With
		On Error Resume Next
	End Sub
	
	''' <summary>
	''' Copies the grid's current row into the ids and the edit controls. Combo texts come from
	''' CaricaValore lookups by id rather than from grid cells. Intestatario is read from BancheSedi
	''' because the grid query does not select it.
	''' </summary>
	Private Sub Visualizza()
		
		' Guards on the grid's row count through IsNothing.IsNt before CurrentRow is read.
		If IsNothing.IsNt(DataGrid1.Rows.Count) Then
			Exit Sub
		End If
		
		On Error Resume Next
		C_Conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idconto").Value
		' Appending "" turns a DBNull cell into an empty string, which Val turns into 0. For
		' example, a null idprogetto gives "" and then project id 0.
		C_Progetto = Val(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idprogetto").Value & "")
		C_Sede = Val(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idsede").Value & "")
		C_Valuta = Val(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("IdValuta").Value & "")
		
		ITA = False
		' AndAlso keeps Like from being applied to a null cell. Example: "C.IV.1.1" matches "*.1"
		' and sets ITA, while "C.IV.1.2" leaves it False.
		If Not IsNothing.IsNt(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells.Item("IdGruppi").Value) AndAlso DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells.Item("IdGruppi").Value Like "*.1" Then ITA = True
		Banca.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("NomeConto").Value
        ' The checkbox is cleared first so a tick from a previously loaded row does not carry
        ' over. Any nonzero ContoAnticipi then ticks it.
        CheckBox1.CheckState = CheckState.Unchecked
        Dim Acc As Boolean = False
        If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("ContoAnticipi").Value <> 0 Then Acc = True
        If Acc = True Then CheckBox1.CheckState = CheckState.Checked
        DataCombo1.Text = CaricaValore("conti", "NomeConto", "idconto", DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value)
		DataCombo2.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
		DataCombo3.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
		DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		Abi.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Abi").Value & ""
		Cab.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Cab").Value & ""
		Cin.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Cin").Value & ""
		Ccorrente.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("ccorrente").Value & ""
        Banca.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("NomeConto").Value & ""
        Iban.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("IBAN").Value & ""
        Swift.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Swift").Value & ""
        Intestatario.Text = CaricaValore("BancheSedi", "Intestatario", "IdConto", C_Conto)
	End Sub
	
	''' <summary>
	''' Brings BancheSedi in line with conti, then fills the four combos. The insert adds a row
	''' holding only the account id and its local site for every account whose idgruppi starts with
	''' 'C.IV.1.', whose idmastro is 3 and whose contoreport does not end in '.0'. It skips accounts
	''' that already have a row and accounts in a GruppiCoge group with BExcl = 1. The delete then
	''' drops BancheSedi rows whose account belongs to such an excluded group.
	''' </summary>
	Private Sub CaricaConti()
        sql = "insert into banchesedi (idconto,idsede) "
        sql = sql & vbCrLf & " select conti.idconto,Conti.idsedelocale from conti "
        sql = sql & vbCrLf & " where conti.idgruppi like 'C.IV.1.%' and idmastro = 3 and not conti.contoreport like '%.0' "
        sql = sql & vbCrLf & " and not exists (select idconto from banchesedi where banchesedi.idconto = conti.idconto)"
        sql = sql & vbCrLf & " and not exists(Select IdConto from Conti C INNER JOIN gruppicoge GC ON C.IdGruppoCoge = GC.IDGruppo where C.idconto =Conti.idconto AND GC.BExcl = 1)"
        EseguiSqlComm(sql)
        sql = "DELETE FROM banchesedi where Exists (Select IdConto from Conti C INNER JOIN gruppicoge GC ON C.IdGruppoCoge = GC.IDGruppo where C.idconto =banchesedi.idconto AND GC.BExcl = 1)"
        EseguiSqlComm(sql)
        ' The account list uses the same mastro, group-prefix and contoreport filters as the
        ' insert, ordered by name and then report code. Its value member IdConto feeds C_Conto.
        sql = "select "
        sql = sql & vbCrLf & " IdConto, "
        sql = sql & vbCrLf & " NomeConto,"
        sql = sql & vbCrLf & " contoreport,"
        sql = sql & vbCrLf & " IdGruppoCoge,"
        sql = sql & vbCrLf & " conti.idmastro  "
        sql = sql & vbCrLf & " from conti "
        sql = sql & vbCrLf & " WHERE idmastro = 3 and idgruppi like 'C.IV.1.%' "
        sql = sql & vbCrLf & " and not contoreport like '%.0'"
        sql = sql & vbCrLf & " ORDER BY  NomeConto, contoreport "
		CaricaCB(DataCombo1, sql, "NomeConto", "IdConto")
		On Error Resume Next
		sql = "select "
		sql = sql & vbCrLf & " Idsede, "
		sql = sql & vbCrLf & " città"
		sql = sql & vbCrLf & " from elencosedi "
		sql = sql & vbCrLf & " "
		sql = sql & vbCrLf & " ORDER BY  città "
		' The other three combos map display text to ids for site, project and currency. Their
		' SelectionChangeCommitted handlers copy SelectedValue into C_Sede, C_Progetto and
		' C_Valuta.
		CaricaCB(DataCombo3, sql, "città", "idsede")
		On Error Resume Next
		sql = "select "
		sql = sql & vbCrLf & " Id, "
		sql = sql & vbCrLf & " titolobreve"
		sql = sql & vbCrLf & " from progetti "
		sql = sql & vbCrLf & " "
		sql = sql & vbCrLf & " ORDER BY  titolobreve "
		CaricaCB(DataCombo2, sql, "Titolobreve", "id")
		On Error Resume Next
		sql = "select "
		sql = sql & vbCrLf & " Id, "
		sql = sql & vbCrLf & " descrizione"
		sql = sql & vbCrLf & " from valute "
		sql = sql & vbCrLf & " "
		sql = sql & vbCrLf & " ORDER BY  descrizione "
		CaricaCB(DataCombo4, sql, "descrizione", "id")
		On Error Resume Next
	End Sub
	
	''' <summary>
	''' Enter (13) or Tab (9) moves focus along a fixed chain: Banca, Iban, Abi, Cab, Cin,
	''' Ccorrente, Swift, Intestatario, DataCombo2, DataCombo3, DataCombo4. Setting Handled to True
	''' keeps the key from reaching the text box.
	''' </summary>
	Private Sub Banca_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Banca.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Iban.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Selecting the whole text on entry makes typing replace the old value. The other Enter
	''' handlers use the same pattern.
	''' </summary>
	Private Sub Banca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Banca.Enter
		With Banca
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Abi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Abi.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Cab.Focus()
		End If
	End Sub
	
	Private Sub Abi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Abi.Enter
		With Abi
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Cab_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cab.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Cin.Focus()
		End If
	End Sub
	
	Private Sub Ccorrente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ccorrente.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Swift.Focus()
		End If
	End Sub
	
	Private Sub Cin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cin.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Ccorrente.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Sets the account and shows its name. It then reloads the grid, which Ridimensiona now limits
	''' to rows for this account, and moves on to the bank name.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
		If DataCombo1.SelectedValue Is Nothing Then Exit Sub
		C_Conto = DataCombo1.SelectedValue
		DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        Ridimensiona()
        Banca.Focus()
    End Sub
	
	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
		With DataCombo1
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Enter or Tab leaves the account combo only when IsNothing.IsNt does not flag C_Conto.
	''' </summary>
	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If Not IsNothing.IsNt(C_Conto) Then
				Banca.Focus()
			End If
		End If
	End Sub
	
	Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
		If DataCombo2.SelectedValue Is Nothing Then Exit Sub
		C_Progetto = DataCombo2.SelectedValue
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        DataCombo3.Focus()
    End Sub
	
	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
		With DataCombo2
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
		If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
			eventArgs.Handled = True
			DataCombo3.Focus()
		End If
	End Sub

    ''' <summary>
    ''' Delete without Shift zeroes C_Progetto, so the next save stores project 0. The combo's text
    ''' is not cleared here.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        'on Del key remove selection from data control
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Progetto = 0
        End If
    End Sub
	
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
		If DataCombo3.SelectedValue Is Nothing Then Exit Sub
		C_Sede = DataCombo3.SelectedValue
		DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
		DataCombo4.Focus()
	End Sub
	
	Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
		With DataCombo3
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Enter or Tab leaves the site combo only when IsNothing.IsNt does not flag C_Sede.
	''' </summary>
	Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If Not IsNothing.IsNt(C_Sede) Then
				DataCombo4.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Redirects focus to the first missing prerequisite, checked in the order account, site, bank
	''' name, holder. The currency combo keeps focus and selects its text only when all four are
	''' present, which keeps the user from reaching the save step too early.
	''' </summary>
	Private Sub DataCombo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo4.Enter
        If IsNothing.IsNt(C_Conto) Then
            DataCombo1.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_Sede) Then
            DataCombo3.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Banca.Text) Then
            Banca.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Me.Intestatario.Text) Then
            Intestatario.Focus()
            Exit Sub
        End If
        With DataCombo4
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Committing a currency is the save trigger. When currency, account and site are all set, the
    ''' record is written. On failure the form keeps its values for correction. On success the
    ''' fields are cleared, the grid is reloaded after Azzera has zeroed C_Conto, and focus returns
    ''' to the account combo.
    ''' </summary>
    Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo4.SelectionChangeCommitted
		If DataCombo4.SelectedValue Is Nothing Then Exit Sub
		C_Valuta = DataCombo4.SelectedValue
		DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)

        If Not IsNothing.IsNt(C_Valuta) And Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_Sede) Then
            Salvataggio()
            If SalvataggioFallito Then Exit Sub
            Azzera()
            Ridimensiona()
            DataCombo1.Focus()
        End If
    End Sub
	
	''' <summary>
	''' Runs the same save path from the keyboard, but focus is not moved back to DataCombo1
	''' afterwards.
	''' </summary>
	Private Sub DataCombo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If Not IsNothing.IsNt(C_Valuta) And Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_Sede) Then
                Salvataggio()
                If SalvataggioFallito Then Exit Sub
                Azzera()
                Ridimensiona()
            End If
		End If
	End Sub
	Private Sub Cab_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cab.Enter
		With Cab
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Cin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cin.Enter
		With Cin
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Ccorrente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ccorrente.Enter
		With Ccorrente
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Deleting needs a chosen account, the AB_Cancella permission and a Yes answer. It removes
	''' every BancheSedi row with that idconto and then refreshes the grid.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		If IsNothing.IsNt(C_Conto) Then Exit Sub
		
		If AB_Cancella = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
		
		EseguiSqlComm("Delete from BancheSedi where idconto=" & C_Conto)
		Ridimensiona()
	End Sub
	''' <summary>
	''' Closes the form. FormClosed then calls Back_Form.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		
		On Error Resume Next
		
		Close()
	End Sub
	
	''' <summary>
	''' Clears the form so a new entry can start from the account combo.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Azzera()
        DataCombo1.Focus()
    End Sub
	
	''' <summary>
	''' Labels are translated first, then the grid is loaded, then CaricaConti syncs BancheSedi and
	''' fills the combos.
	''' </summary>
	Private Sub Banche_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
        TraduciFormBanche()
        On Error Resume Next
        On Error Resume Next
        Ridimensiona()
		CaricaConti()
	End Sub
    ''' <summary>
    ''' Clears every edit control and zeroes the four ids, so the next save and the next grid reload
    ''' start from no selection.
    ''' </summary>
    Private Sub Azzera()
        DataCombo1.Text = ""
        DataCombo2.Text = ""
        DataCombo3.Text = ""
        DataCombo4.Text = ""
        Abi.Text = ""
        CheckBox1.CheckState = CheckState.Unchecked
        Cab.Text = ""
        Iban.Text = ""
        Swift.Text = ""
        Ccorrente.Text = ""
        Intestatario.Text = ""
        Banca.Text = ""
        Cin.Text = ""
        C_Conto = 0
        C_Valuta = 0
        C_Sede = 0
        C_Progetto = 0
    End Sub
    ''' <summary>
    ''' Reloads the grid. BancheSedi is inner-joined to conti and GruppiCoge, so rows without an
    ''' account or group are dropped, and left-joined to site, state, project and currency, so
    ''' missing lookups show as empty. Rows whose group has BEXCL = 1 are left out, and when C_Conto
    ''' is set only that account's rows appear. The column indices used below follow the SELECT
    ''' order: 0 idBanca, 5 NomeBL, 7 to 13 the bank fields, 17 ContoAnticipi, 18 to 20 the ids.
    ''' </summary>
    Private Sub Ridimensiona()
        sql = "SELECT "
        sql = sql & vbCrLf & " B.idBanca, "
        sql = sql & vbCrLf & " B.idProgetto, "
        sql = sql & vbCrLf & " D.Città, "
        sql = sql & vbCrLf & " S.DescStato, "
        sql = sql & vbCrLf & " S.IdStato, "
        sql = sql & vbCrLf & " C.NomeConto AS NomeBL, "
        sql = sql & vbCrLf & " C.idGruppi, "
        sql = sql & vbCrLf & " B.NomeConto AS NomeConto, "
        sql = sql & vbCrLf & " B.ABI, "
        sql = sql & vbCrLf & " B.CAB, "
        sql = sql & vbCrLf & " B.CCorrente, "
        sql = sql & vbCrLf & " B.Cin, "
        sql = sql & vbCrLf & " B.Iban, "
        sql = sql & vbCrLf & " B.swift, "
        sql = sql & vbCrLf & " P.Titolobreve,"
        sql = sql & vbCrLf & " V.descrizione,"
        sql = sql & vbCrLf & " C.ContoReport, "
        sql = sql & vbCrLf & " B.ContoAnticipi, "
        sql = sql & vbCrLf & " B.IDConto, "
        sql = sql & vbCrLf & " B.IDValuta, "
        sql = sql & vbCrLf & " B.IDSede "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " BancheSedi As B "
        sql = sql & vbCrLf & " INNER join conti AS C on C.idconto = B.idconto"
        sql = sql & vbCrLf & " INNER join GruppiCoge  AS GC on C.idGruppoCoge = GC.idGruppo"
        sql = sql & vbCrLf & " left join elencosedi AS D on D.idsede = B.idsede"
        sql = sql & vbCrLf & " left join Stati AS S on S.idstato = D.idstato"
        sql = sql & vbCrLf & " left join  progetti AS P on P.id = B.idprogetto"
        sql = sql & vbCrLf & " left join  valute AS V on V.id = B.idValuta"
        sql = sql & vbCrLf & " WHERE NOT GC.BEXCL = 1"
        If Not IsNothing.IsNt(C_Conto) Then
            sql = sql & vbCrLf & " AND B.IDConto = " & C_Conto
        End If
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " C.idGruppi, "
        sql = sql & vbCrLf & " C.ContoReport, "
        sql = sql & vbCrLf & " S.DescStato, "
        sql = sql & vbCrLf & " D.Città, "
        sql = sql & vbCrLf & " C.NomeConto, "
        sql = sql & vbCrLf & " P.Titolobreve,"
        sql = sql & vbCrLf & " V.descrizione"
        ' The rows are read through the ADO.NET connection cs into Elenco, which is fully loaded
        ' before the command is disposed.
        Apri_Cs()
        Elenco = New Data.DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        'Visualizzo i dati
        DataGrid1.InitializeLifetimeService()
        ' Elenco is bound through a BindingSource. Each column header is then replaced by an
        ' auto-filter header cell so the user can filter column by column.
        Dim bs As New BindingSource(Elenco, vbNullString)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        Dim colcounter As DataGridViewColumn
        If DataGrid1.DataSource IsNot Nothing Then
            For Each colcounter In DataGrid1.Columns
                colcounter.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(colcounter.HeaderCell)
                colcounter.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        ' The whole grid is made read-only here, and FormattaDatagrid then reopens the chosen
        ' columns.
        DataGrid1.ReadOnly = True

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        FormattaDatagrid()
        ' idBanca, idProgetto and IdStato are hidden, and so are the id columns from index 18
        ' onward.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Width = 80
        DataGrid1.Columns(3).Width = 150
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Width = 280
        DataGrid1.Columns(6).Width = 60
        DataGrid1.Columns(7).Width = 270
        DataGrid1.Columns(8).Width = 50
        DataGrid1.Columns(9).Width = 50
        DataGrid1.Columns(10).Width = 110
        DataGrid1.Columns(11).Width = 35
        DataGrid1.Columns(12).Width = 200
        DataGrid1.Columns(13).Width = 150
        DataGrid1.Columns(14).Width = 200
        DataGrid1.Columns(15).Width = 40
        DataGrid1.Columns(17).Width = 50
        DataGrid1.Columns(5).HeaderText = "Conto"
        DataGrid1.Columns(7).HeaderText = "Nome"
        DataGrid1.Columns(14).HeaderText = "Progetto"
        DataGrid1.Columns(15).HeaderText = "Curr"
        For i = 18 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next
        On Error Resume Next
        'eseguo la localizzazione del datagrid
        TraduciFormDataGrid_banche()
        ' Restoring the scroll position and selection to pos can fail when the reload returned
        ' fewer rows. The On Error Resume Next above lets the method finish anyway.
        DataGrid1.FirstDisplayedScrollingRowIndex = pos
        DataGrid1.Rows(0).Selected = False
        DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid1.Rows(pos).Selected = True
    End Sub
    ''' <summary>
    ''' Marks columns 7 to 13 (bank name through SWIFT) and column 17 (ContoAnticipi) as editable
    ''' with a white background. All other columns stay light yellow and read-only. These ranges
    ''' depend on the SELECT order in Ridimensiona, so adding or moving a column there shifts them.
    ''' </summary>
    Private Sub FormattaDatagrid()

		On Error Resume Next
		sql = sql & vbCrLf & "5 C.NomeConto, "
		sql = sql & vbCrLf & "6 C.idGruppi, "
		sql = sql & vbCrLf & "7 B.NomeConto, "
		sql = sql & vbCrLf & "8 B.ABI, "
		sql = sql & vbCrLf & "9 B.CAB, "
		sql = sql & vbCrLf & "10 B.CCorrente, "
		sql = sql & vbCrLf & "11 B.Cin, "
		sql = sql & vbCrLf & "12 B.Iban, "
		sql = sql & vbCrLf & "13 B.swift, "
		
        With DataGrid1
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next i
            For i = 7 To 13
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
            For i = 17 To 17
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
        End With
		DataGrid1.ReadOnly = False
		With DataGrid1
			For i = 0 To 6
				.Columns(i).ReadOnly = True
			Next 
			For i = 7 To 13
				.Columns(i).ReadOnly = False
			Next 
			For i = 14 To 16
				.Columns(i).ReadOnly = True
			Next 
			For i = 17 To 17
				.Columns(i).ReadOnly = False
			Next 
			For i = 18 To .ColumnCount - 1
				.Columns(i).ReadOnly = True
			Next 
		End With
		
	End Sub
	''' <summary>
	''' The grid's width follows the form minus 29 px, and its height fills down to 43 px above the
	''' form's bottom. Label25 stays at the top-left and spans the full width.
	''' </summary>
	Private Sub Banche_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		DataGrid1.Width = Me.Width - 29
		Label25.Width = Me.Width
		Label25.SetBounds((0), (0), (Me.Width), (0), BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
		DataGrid1.Height = Me.Height - DataGrid1.Top - 43
	End Sub

	Private Sub Banche_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
		Back_Form()
	End Sub

	Private Sub Swift_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Swift.Enter
		With Swift
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Swift_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Swift.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Intestatario.Focus()
		End If
	End Sub

    Private Sub Intestatario_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Intestatario.Enter

        With Intestatario
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Intestatario_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Intestatario.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            DataCombo2.Focus()
        End If
    End Sub
    Private Sub Iban_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iban.Enter

        With Iban
        End With


        With Iban
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Example for an ITA account with a 27-character IBAN: characters 3 to 5 go to Cin, 6 to 10 to
    ''' Abi, 11 to 15 to Cab and 16 to 27 to Ccorrente. Shorter text shows a message and leaves the
    ''' fields unchanged. Other accounts skip the split entirely. Focus moves to Abi in every case.
    ''' </summary>
    Private Sub Iban_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iban.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If ITA = True Then
                If Len(Iban.Text) < 27 Then
                    MsgBox("Lunghezza IBAN Sbagliata" & vbCrLf & "Deve essere composta da <IT><CIN><ABI (5)><Cab (5)<CCorrente (12)>")
                Else
                    Dim C1 As String = Iban.Text
                    Cin.Text = Mid(C1, 3, 3)
                    Abi.Text = Mid(C1, 6, 5)
                    Cab.Text = Mid(C1, 11, 5)
                    Ccorrente.Text = Mid(C1, 16, 12)
                End If
            End If
            Abi.Focus()

        End If
    End Sub

    Private Sub lblLabels6_Click(sender As Object, e As EventArgs) Handles lblLabels6.Click

    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 sets the height of the rows shown, and of rows created later, to 18.
            DataGrid1.RowTemplate.Height = 18
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 18
            Next
        End If
    End Sub

    ''' <summary>
    ''' Remembers the row in pos so later reloads return to it, loads that row into the edit fields
    ''' and focuses the account combo.
    ''' </summary>
    Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        pos = DataGrid1.CurrentRow.Index
        Visualizza()
        DataCombo1.Focus()
    End Sub
    ''' <summary>
    ''' A single click on one of the bank text columns starts editing at once. A click on
    ''' ContoAnticipi writes the value returned by ControllaCheckCell straight to BancheSedi for the
    ''' row's IdConto and reloads the grid, with no edit step.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Dim NomeColonna As String = DataGrid1.Columns(e.ColumnIndex).Name
        sql = sql & vbCrLf & "5 C.NomeConto, "
        sql = sql & vbCrLf & "7 B.NomeConto, "
        sql = sql & vbCrLf & "8 B.ABI, "
        sql = sql & vbCrLf & "9 B.CAB, "
        sql = sql & vbCrLf & "10 B.CCorrente, "
        sql = sql & vbCrLf & "11 B.Cin, "
        sql = sql & vbCrLf & "12 B.Iban, "
        sql = sql & vbCrLf & "13 B.swift, "

        If NomeColonna = "CCorrente" Or NomeColonna = "Iban" Then DataGrid1.BeginEdit(True) : Exit Sub
        If NomeColonna = "SWIFT" Or NomeColonna = "NomeConto" Or NomeColonna = "Intestatario" Then DataGrid1.BeginEdit(True) : Exit Sub
        If NomeColonna = "ABI" Or NomeColonna = "CAB" Or NomeColonna = "CIN" Then DataGrid1.BeginEdit(True) : Exit Sub

        If NomeColonna = "ContoAnticipi" Then
            Dim valore As Integer = ControllaCheckCell(DataGrid1, e.ColumnIndex) : PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            Posdgv1 = DataGrid1.CurrentRow.Index
            On Error Resume Next
            sql = "update BancheSedi set ContoAnticipi = " & valore
            sql = sql & vbCrLf & " where IdConto = " & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells.Item("IdConto").Value
            EseguiSqlComm(sql)
            Ridimensiona()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Setting ThrowException to False suppresses the grid's default error dialog when a cell value
    ''' fails to convert.
    ''' </summary>
    Private Sub DataGrid1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        Dim errorString As String = e.ToString()
        e.ThrowException = False
    End Sub
    ''' <summary>
    ''' Holds the cell's value from before editing, captured in CellBeginEdit. CellEndEdit puts it
    ''' back when an IBAN is rejected. PosStart1 and Posdgv1 hold the first visible row and the
    ''' current row index.
    ''' </summary>
    Dim SalvaValore As String
    Dim PosStart1 As Integer
    Dim Posdgv1 As Integer

    ''' <summary>
    ''' Records the scroll position and current row, copies the row index into C_rig and saves the
    ''' original cell text. Rows without an IdBanca are skipped.
    ''' </summary>
    Private Sub DataGrid1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex : Posdgv1 = 0
        Posdgv1 = DataGrid1.CurrentRow.Index
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        Posdgv1 = DataGrid1.CurrentRow.Index
        C_rig = Posdgv1
        If IsNothing.IsNt(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells.Item("IdBanca").Value) Then Exit Sub
        Dim NomeColonna As String = DataGrid1.Columns(e.ColumnIndex).Name
        On Error Resume Next
        SalvaValore = CStr(DataGrid1.Rows(Posdgv1).Cells(NomeColonna).Value)
    End Sub

    ''' <summary>
    ''' Writes an edited bank cell back to the database. The SQL aliases swift and Cin become SWIFT
    ''' and CIN, so the exact-name checks below match. Any column outside the bank fields only
    ''' clears SalvaValore and returns.
    ''' </summary>
    Private Sub DataGrid1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If IsNothing.IsNt(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells.Item("IdBanca").Value) Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex : Posdgv1 = DataGrid1.CurrentRow.Index
        Dim NomeColonna As String = DataGrid1.Columns(e.ColumnIndex).Name
        Dim Riga As Integer = e.ColumnIndex
        If UCase(NomeColonna) = "SWIFT" Or UCase(NomeColonna) = "CIN" Then NomeColonna = UCase(NomeColonna)

        If NomeColonna = "CCorrente" Or NomeColonna = "Iban" Then
        ElseIf NomeColonna = "SWIFT" Or NomeColonna = "NomeConto" Or NomeColonna = "Intestatario" Then
        ElseIf NomeColonna = "ABI" Or NomeColonna = "CAB" Or NomeColonna = "CIN" Then
        Else
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            Posdgv1 = 0 : Posdgv1 = DataGrid1.CurrentRow.Index
            SalvaValore = ""
            Exit Sub
        End If

        Dim Valore As String = ""

        If Not IsDBNull(DataGrid1.Rows(Posdgv1).Cells(NomeColonna).Value) Then
            Valore = DataGrid1.Rows(Posdgv1).Cells(NomeColonna).Value
        End If


        Dim Campo As String = ""
        ' Each value is cut to its column's length and trimmed. For example, a 15-character
        ' account number keeps only its first 12 characters.
        If NomeColonna = "CCorrente" Then Campo = Trim(Microsoft.VisualBasic.Left(Valore, 12))
        If NomeColonna = "Iban" Then Campo = Trim(Microsoft.VisualBasic.Left(Valore, 50))
        If NomeColonna = "SWIFT" Then Campo = Trim(Microsoft.VisualBasic.Left(Valore, 50))
        If NomeColonna = "NomeConto" Then Campo = Trim(Microsoft.VisualBasic.Left(Valore, 60))
        If NomeColonna = "Intestatario" Then Campo = Trim(Microsoft.VisualBasic.Left(Valore, 50))
        If NomeColonna = "ABI" Then Campo = Trim(Microsoft.VisualBasic.Left(Valore, 5))
        If NomeColonna = "CAB" Then Campo = Trim(Microsoft.VisualBasic.Left(Valore, 5))
        If NomeColonna = "CIN" Then Campo = Trim(Microsoft.VisualBasic.Left(Valore, 3))

        If IsDBNull(DataGrid1.Rows(Posdgv1).Cells(NomeColonna).Value) Then
            Valore = ""
        Else
            ' VerificaIban decides on the new IBAN. When it accepts, P_Abi, P_Cab, P_CCorr and
            ' P_Cin (each used only when IsNothing.IsNt does not flag it) are passed with the IBAN
            ' to AggiornaDistinte for the row's IdBanca. When it rejects and Errore is set, the
            ' original value is restored and the method returns without a reload.
            If NomeColonna = "Iban" Then
                If VerificaIban(Campo) = True Then
                    Dim IdBanca As Double = DataGrid1.Rows(Posdgv1).Cells("IdBanca").Value
                    Dim NuovoCCorr As String = ""
                    Dim NuovoCab As String = ""
                    Dim NuovoAbi As String = ""
                    Dim NuovoCin As String = ""
                    If Not IsNothing.IsNt(P_Abi) Then NuovoAbi = P_Abi
                    If Not IsNothing.IsNt(P_Cab) Then NuovoCab = P_Cab
                    If Not IsNothing.IsNt(P_CCorr) Then NuovoCCorr = P_CCorr
                    If Not IsNothing.IsNt(P_Cin) Then NuovoCin = P_Cin
                    AggiornaDistinte(IdBanca, Campo, NuovoAbi, NuovoCab, NuovoCin, NuovoCCorr)
                ElseIf Errore = True Then
                    DataGrid1.Rows(Posdgv1).Cells(NomeColonna).Value = SalvaValore
                    SalvaValore = ""
                    Exit Sub
                End If
                Ridimensiona()
                SalvaValore = ""
                Valore = ""
            Else
                ' Opens a recordset selecting only the edited column for the row's IdBanca, sets
                ' Fields(0) and calls Update. Rs is the module-level rrcd1, so the Finally block
                ' closes it, which lets Salvataggio open it again. A failed update is cancelled
                ' and its message shown. This path does not reload the grid.
                Dim Rs As ADODB.Recordset = rrcd1
                sql = "Select  " & NomeColonna & " from BancheSedi"
                sql = sql & vbCrLf & " where  IdBanca=" & DataGrid1.Rows(Posdgv1).Cells("IdBanca").Value
                Rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                Try
                    If Rs.EOF = False Then
                        Rs.Fields.Item(0).Value = Campo
                        Rs.Update()
                    End If
                Catch ex As Exception
                    If Rs.EditMode <> EditModeEnum.adEditNone Then Rs.CancelUpdate()
                    MsgBox(ex.Message)
                Finally
                    Rs.Close()
                End Try
                Rs = Nothing
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                Posdgv1 = 0 : Posdgv1 = DataGrid1.CurrentRow.Index
                SalvaValore = ""
            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets the form captions for the language in Id_LinguaClient: EN, ES, PO or FR. Any other code
    ''' gets the Case Else captions. Grid headers are translated separately by
    ''' TraduciFormDataGrid_banche, which Ridimensiona calls.
    ''' </summary>
    Private Sub TraduciFormBanche()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                CheckBox1.Text = "Advances Account"

                Label1.Text = "Bank"
                Label2.Text = "Nominee"
                Label25.Text = "Banks"
                lblLabels0.Text = "Account"
                lblLabels1.Text = "Bank Code"
                lblLabels2.Text = "Cab"
                lblLabels3.Text = "CIN"
                lblLabels4.Text = "Account Nr."
                lblLabels5.Text = "IBAN"
                lblLabels6.Text = "SWIFT"
                lblLabels7.Text = "Project :"
                lblLabels8.Text = "Site :"
                lblLabels9.Text = "Currency:"
            Case "ES"
                CheckBox1.Text = "Cuenta de anticipos"

                Label1.Text = "Banco"
                Label2.Text = "Nominado"
                Label25.Text = "Bancos"
                lblLabels0.Text = "Cuenta"
                lblLabels1.Text = "ABI"
                lblLabels2.Text = "Cab"
                lblLabels3.Text = "NIC"
                lblLabels4.Text = "C/Corriente"
                lblLabels5.Text = "IBAN"
                lblLabels6.Text = "SWIFT"
                lblLabels7.Text = "Proyecto :"
                lblLabels8.Text = "Sitio:"
                lblLabels9.Text = "Moneda"
            Case "PO"
                CheckBox1.Text = "Conta de Adiantamentos"

                Label1.Text = "Banco"
                Label2.Text = "Nomeado"
                Label25.Text = "Banks"
                lblLabels0.Text = "Conta"
                lblLabels1.Text = "Abi"
                lblLabels2.Text = "Cab"
                lblLabels3.Text = "CIN"
                lblLabels4.Text = "Banco C/Corrente"
                lblLabels5.Text = "IBAN"
                lblLabels6.Text = "SWIFT"
                lblLabels7.Text = "Projeto :"
                lblLabels8.Text = "Site:"
                lblLabels9.Text = "Moeda"
            Case "FR"
                CheckBox1.Text = "Compte d'avances"

                Label1.Text = "Banque"
                Label2.Text = "Nominé"
                Label25.Text = "Banques"
                lblLabels0.Text = "Compte"
                lblLabels1.Text = "Abi"
                lblLabels2.Text = "Cab"
                lblLabels3.Text = "CIN"
                lblLabels4.Text = "C/bancaire"
                lblLabels5.Text = "IBAN"
                lblLabels6.Text = "SWIFT"
                lblLabels7.Text = "Projet :"
                lblLabels8.Text = "Site:"
                lblLabels9.Text = "Devise"

            Case Else
                CheckBox1.Text = "Conto Anticipi"

                Label1.Text = "Banca"
                Label2.Text = "Intestatario"
                Label25.Text = "Banche"
                lblLabels0.Text = "Conto"
                lblLabels1.Text = "Abi"
                lblLabels2.Text = "Cab"
                lblLabels3.Text = "CIN"
                lblLabels4.Text = "C/Corrente"
                lblLabels5.Text = "IBAN"
                lblLabels6.Text = "SWIFT"
                lblLabels7.Text = "Progetto :"
                lblLabels8.Text = "Sede :"
                lblLabels9.Text = "Valuta :"


        End Select
    End Sub

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

End Class
