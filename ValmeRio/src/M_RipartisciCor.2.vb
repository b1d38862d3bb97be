' Runs a data-entry form where the user picks a project, then an operating site, then optionally
' an administrative site, then an account, and separately an origin account. Enter or Tab in each
' combo moves focus to the next field once the shared variable for that step is set. Each
' selection is stored in module-level variables (C_ProgettoRendiconto, C_SedeC, C_SedeAmm,
' C_Conto, C_IdGruppo, C_ContoOrigine) that later handlers read, so the fields depend on being
' filled in order. VisualizzaProporzione totals the rows in the table named TempLgg followed by
' ApriDbSede.NomePc and shows them as percentages of the Dare amount. Command1 empties that same
' table before closing.
Option Strict Off
Option Explicit On

Partial Friend Class M_RipartisciCor
	Inherits System.Windows.Forms.Form
	Public WithEvents DescrizioneOrigine As System.Windows.Forms.TextBox
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents ProgettoOr As System.Windows.Forms.TextBox
	Public WithEvents Label34 As System.Windows.Forms.Label
	Public WithEvents Button2 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents DcBItem As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents PropStorno As System.Windows.Forms.TextBox
	Public WithEvents PropOrigine As System.Windows.Forms.TextBox
	Public WithEvents TotaleOriginale As System.Windows.Forms.TextBox
	Public WithEvents saldoeuro As System.Windows.Forms.TextBox
	Public WithEvents avere As System.Windows.Forms.TextBox
	Public WithEvents Dare As System.Windows.Forms.TextBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	
	''' <summary>
	''' Fills DataCombo2 with contacts sorted by company name, showing the name and using idcontatto
	''' as the value, then tries to preselect an entry.
	''' </summary>
	Private Sub CaricaBadge() 
		
		sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti" 
		sql = sql & vbCrLf & " ORDER BY NomeSocietà" 
		CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
		
		' Lookup errors are ignored, so the list stays loaded even if a lookup fails. The badge
		' lookup runs second, so when both C_Contatto and N_Badge are set, the badge match wins.
		On Error Resume Next
		If IsNt(C_Contatto) = False Then DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
		
		On Error Resume Next
		If IsNt(N_Badge) = False Then DataCombo2.Text = CaricaLikeValore("contatti", "nomesocietà", "Badge", N_Badge)
		
	End Sub
	
	''' <summary>
	''' Shows what share of the Dare amount is already covered by the deposit total and by the
	''' withdrawal total in the temporary table, as percentages with four decimals. It also shows
	''' the Dare minus avere balance.
	''' </summary>
	Private Sub VisualizzaProporzione() 
		
		Dim importototale As Decimal
		Dim Risultato As Decimal
		Dim rs As ADODB.Recordset
		
		' If either field is empty, the sub exits and the earlier percentages stay on screen. The
		' zero check below keeps the divisions later in the sub from dividing by zero.
		If IsNt(Dare.Text) Then Exit Sub 
		If IsNt(TotaleOriginale.Text) Then Exit Sub 
		
		importototale = CDbl(Dare.Text) + 0
		If importototale = 0 Then Exit Sub
		
		rs = rrcd0
		sql = "SELECT SUM("
		' When C_Valuta is 1001, the euro columns are summed. For any other value, the Importo
		' columns are summed.
		If C_Valuta = 1001 Then
			sql = sql & "eurodepositi"
		Else
			sql = sql & "Importodepositi"
		End If
		sql = sql & ") AS Ripartito FROM TempLgg" & ApriDbSede.NomePc
		
		
		rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		Risultato = 0
		' An empty table, or a SUM that returns NULL, leaves Risultato at 0, so the percentage
		' shows as zero.
		If rs.EOF = False Then
			If IsDBNull(rs.Fields(0).Value) = False Then
				Risultato = rs.Fields(0).Value
			End If
		End If
		rs.Close()
		rs = Nothing
		
		
		' For example, with Dare 200 and deposits summing to 50, this gives 50 / 200 * 100 = 25,
		' shown as 25.0000.
		PropOrigine.Text = CStr(Risultato / importototale * 100)
		PropOrigine.Text = FormatNumber(PropOrigine.Text, 4)
		
		
		rs = rrcd0
		sql = "SELECT SUM("
		If C_Valuta = 1001 Then
			sql = sql & "euroPrelievi"
		Else
			sql = sql & "ImportoPrelievi"
		End If
		sql = sql & ") AS Ripartito FROM TempLgg" & ApriDbSede.NomePc
		
		rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		Risultato = 0
		If rs.EOF = False Then
			If IsDBNull(rs.Fields(0).Value) = False Then
				Risultato = rs.Fields(0).Value
			End If
		End If
		rs.Close()
		rs = Nothing
		
		' Uses the same divisor as PropOrigine, so both percentages are relative to Dare.
		PropStorno.Text = CStr(Risultato / importototale * 100)
		PropStorno.Text = FormatNumber(PropStorno.Text, 4)
		
		
		' From here on, conversion errors are skipped line by line. If avere is not numeric, the
		' subtraction is skipped and the balance equals Dare, e.g. Dare 200 with avere blank shows
		' 200.00.
		On Error Resume Next
		Dim mdare As Double
		mdare = 0
		If IsDBNull(CDbl(Dare.Text)) = False Then mdare = CDbl(Dare.Text)
		
		
		If IsDBNull(CDbl(avere.Text)) = False Then mdare = mdare - CDbl(avere.Text)
		
		saldoeuro.Text = FormatNumber(mdare, 2)
		
	End Sub
	
	''' <summary>
	''' When no amount to distribute is set, the form closes as soon as the project combo gets
	''' focus.
	''' </summary>
	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
		If IsNt(ImportoDaRipartire) Then
			On Error Resume Next
			Me.Close()
		End If
	End Sub
	
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		' Character codes 13 and 9 are Enter and Tab. Setting Handled stops the default key
		' handling, so focus moves only where this code sends it.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' Only projects above 10000001 trigger the site lookup. The administrative site is
			' copied from the operating site only when it has no value yet, so a site already
			' chosen is kept.
			If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
				C_SedeC = Sede_progetto(C_ProgettoRendiconto)
				If IsNt(C_SedeC) = False Then
					If IsNt(C_SedeAmm) And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC
				End If
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
			End If
			CaricaDcBItem()
			ComboSede.Focus()
		End If
	End Sub
	
	
	''' <summary>
	''' Stores the chosen operating site, defaults the administrative site to it when that is unset,
	''' and then skips the administrative combo unless UsaSedeAmm is set.
	''' </summary>
	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
		If ComboSede.SelectedValue Is Nothing Then Exit Sub
		C_SedeC = CDbl(ComboSede.SelectedValue)
		ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
		If IsNt(C_SedeAmm) And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		If UsaSedeAmm = True Then
			ComboSedeAmm.Focus()
		Else
			DcBItem.Focus()
		End If
	End Sub
	
	''' <summary>
	''' For projects above 10000001, focus leaves the site combo as soon as it is entered, because
	''' the site was already taken from the project.
	''' </summary>
	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
		If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
			If IsNt(C_SedeAmm) And IsNt(C_SedeC) = False Then
				C_SedeAmm = C_SedeC
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If
			If UsaSedeAmm = True Then
				ComboSedeAmm.Focus()
			Else
				DcBItem.Focus()
			End If
		End If
	End Sub
	
	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNt(C_SedeAmm) And IsNt(C_SedeC) = False Then
				C_SedeAmm = C_SedeC
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If
			' Focus moves on only once an operating site is known. Until then, Enter or Tab leaves
			' the cursor in this combo.
			If IsNt(C_SedeC) = False Then
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				If UsaSedeAmm = True Then
					ComboSedeAmm.Focus()
				Else
					DcBItem.Focus()
				End If
			End If
		End If
	End Sub
	
	
	''' <summary>
	''' Picks the origin account. An empty value keeps focus here. Otherwise the linked group is
	''' loaded, the origin details are displayed, and focus moves to the description.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Return
        C_ContoOrigine = CDbl(DataCombo1.SelectedValue)
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        If IsNt(C_ContoOrigine) Then
            DataCombo1.Focus()
            Exit Sub
        Else
            ' When Controlla_BustaPaga is set, C_IdGruppoOrigine is left unchanged instead of
            ' being taken from the account.
            If Controlla_BustaPaga = False Then C_IdGruppoOrigine = Conto_Collegato(C_ContoOrigine)
            VisualizzaOrigine()
            DescrizioneOrigine.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Selects the whole text on entry, so typing replaces it.
    ''' </summary>
    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        On Error Resume Next
        DataCombo1.[Select](0, Len(DataCombo1.Text))
    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNt(C_ContoOrigine) Then
				DataCombo1.Focus()
				Exit Sub
			Else
				DescrizioneOrigine.Focus()
			End If
		End If
	End Sub
	
	Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
        On Error Resume Next
        DataCombo3.[Select](0, Len(DataCombo3.Text))
    End Sub

    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' The second combo sets C_IdGruppo, and focus continues to Data only once a group is
			' chosen.
			If IsNt(C_IdGruppo) = False Then
				Data.Focus()
			End If
		End If
	End Sub
	
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Return
        C_IdGruppo = CDbl(DataCombo3.SelectedValue)
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        Data.Focus()
    End Sub

    ''' <summary>
    ''' Redisplays the current account as name plus report code on entry, or clears the text when no
    ''' account is chosen.
    ''' </summary>
    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBItem.Enter
        On Error Resume Next
        If IsNt(C_Conto) = False Then
            DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)
        Else
            DcBItem.Text = ""
        End If
        DcBItem.[Select](0, Len(DcBItem.Text))
    End Sub

    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcBItem.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNt(C_Conto) Then
				DcBItem.Focus()
				Exit Sub
			Else
				C_IdGruppo = Conto_Collegato(C_Conto)
				On Error Resume Next
				TblInput = "select * from Conti where idconto = "
				TblInput = TblInput & CStr(C_Conto)
				rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				rrcd0.MoveFirst()
				C_Progetto = rrcd0.Fields("idprogetto").Value
				Call Close_rrcd()
				' Payroll mode (Controlla_BustaPaga) sends focus to the group combo, otherwise
				' focus goes straight to Data.
				If Controlla_BustaPaga = False Then
					Data.Focus()
				Else
					DataCombo3.Focus()
				End If
			End If
		End If
	End Sub
	
	''' <summary>
	''' Stores the chosen account, reads its project from Conti, and fills the budget and spent
	''' fields before moving focus on.
	''' </summary>
	Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcBItem.SelectionChangeCommitted
        If DcBItem.SelectedValue Is Nothing Then Return
        C_Conto = CDbl(DcBItem.SelectedValue)
        DcBItem.Text = DcBItem.GetItemText(DcBItem.SelectedItem)
        If IsNt(C_Conto) Then
            DcBItem.Focus()
            Exit Sub
        Else
            If Controlla_BustaPaga = False Then
                C_IdGruppo = Conto_Collegato(C_Conto)
            End If
            TblInput = "select * from Conti where idconto = "
            TblInput = TblInput & CStr(C_Conto)
            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd0.MoveFirst()
            C_Progetto = rrcd0.Fields("idprogetto").Value
            ' The budget field is reset to 0 first and is filled with the real budget only when
            ' the account's Idmastro is 4. This keeps a value from an earlier account from
            ' lingering.
            S_budget.Text = CStr(0)
            If rrcd0.Fields("Idmastro").Value = 4 Then
                S_budget.Text = FormatNumber(Valore_budget(C_Progetto, C_Conto), 2)
            End If
            Saldo1.Text = CStr(Speso_budget(0, C_Conto, C_Progetto, 0, 0))
            rrcd0.Close()
            Call Close_rrcd()
            If Controlla_BustaPaga = False Then
                Data.Focus()
            Else
                DataCombo3.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the account uses badges, leaving the account combo loads the contact list and sends
    ''' focus to DataCombo2 instead of the next field.
    ''' </summary>
    Private Sub DCBItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBItem.Leave
		If IsNt(C_Conto) = False Then
			If F_UsaBadge(C_Conto) = True Then
				Call CaricaBadge()
				DataCombo2.Focus()
				Exit Sub
			End If
		End If
	End Sub
	
	''' <summary>
	''' Handles three cases. A project above 10000001 loads its sites and accounts. Exactly 10000001
	''' loads only the accounts. Any lower value does nothing, and focus stays put.
	''' </summary>
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Return
        C_ProgettoRendiconto = CDbl(DcProgetto.SelectedValue)
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            If IsNt(C_SedeC) = False Then
                If IsNt(C_SedeAmm) And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            Call CaricaDcBItem()
            ComboSede.Focus()
        ElseIf IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto = 10000001 Then
            Call CaricaDcBItem()
            ComboSede.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Return
        C_SedeAmm = CDbl(ComboSedeAmm.SelectedValue)
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If IsNt(C_SedeAmm) = False Then
            DcBItem.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Without a project, the administrative site combo cannot be used and focus returns to the
    ''' project combo.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNt(C_ProgettoRendiconto) = True Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(C_SedeAmm) And IsNt(C_SedeC) = False Then
            C_SedeAmm = C_SedeC
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        ComboSedeAmm.[Select](0, Len(ComboSedeAmm.Text))
    End Sub

    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNt(C_SedeAmm) = False Then
				DcBItem.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Empties this machine's temporary table and closes the shared recordset before closing the
	''' form, so the next session does not see the current rows.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		EseguiSqlComm("delete  from templgg" & ApriDbSede.NomePc)
		Call Close_rrcd()
		Me.Close()
	End Sub
End Class
