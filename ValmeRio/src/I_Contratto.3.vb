' Handles data entry on a contract form built from linked combo boxes. Each picker stores its
' committed value in a shared variable such as C_ContattoD, C_ContoDd or C_Valuta, then moves
' focus to the next field, so Enter works like Tab only once that variable holds a value. When a
' contact is chosen, the matching account field is filled from F_IdContoContatti, unless an
' account is already set and F_Anagrafica is false for it. Load fills every combo from the
' database, using one contact query and two account queries that several boxes share. F3 opens a
' helper form and hides this one.
Option Strict Off
Option Explicit On
Partial Friend Class I_Contratto
	Inherits System.Windows.Forms.Form
	
	Public WithEvents Data2 As System.Windows.Forms.ComboBox
	Public WithEvents Data1 As System.Windows.Forms.ComboBox
	Public WithEvents Data3 As System.Windows.Forms.ComboBox
	Public WithEvents Data5 As System.Windows.Forms.ComboBox
	Public WithEvents Data8 As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	''' <summary>
	''' ComboSedeAmm and ComboSede are filled from the same elencosedi query at load, so both list
	''' the same sites sorted by city, with idsede as the value.
	''' </summary>
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	
	Private Sub Data8_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data8.KeyPress
		' Asc of the typed character; 13 is Enter.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			'GESTIONE ENTER = TAB
			On Error Resume Next
			' Enter moves on only once a contact is stored in C_ContattoA; while IsNt holds for it
			' the key does nothing, so the field cannot be skipped this way.
			If Not IsNt(C_ContattoA) Then Data9.Focus()
		End If
	End Sub
	
	Private Sub Data8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data8.Enter
		With Data8
			' Selecting the whole text on entry lets newly typed text replace the old one; every
			' Enter handler below does the same.
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Data8_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data8.Leave
		On Error Resume Next
		
		' On leaving, the Data7 account follows the contact. When IsNt holds for C_ContoDA, it is
		' always set from F_IdContoContatti(C_ContattoA). When C_ContoDA is set, it is replaced
		' only if F_Anagrafica returns true for it, so an account that fails that test is kept.
		If Not IsNt(C_ContoDA) Then
			
			If F_Anagrafica(C_ContoDA) Then
				C_ContoDA = F_IdContoContatti(C_ContattoA)
				' CaricaValore reads nomeconto from conti where idconto matches, so the box shows
				' the account name rather than its id.
				Data7.Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoDA)
			End If
		Else
			C_ContoDA = F_IdContoContatti(C_ContattoA)
			Data7.Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoDA)
		End If
		
	End Sub
	
	Private Sub Data9_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Data9.SelectionChangeCommitted
        ' The empty If branch means a commit with no SelectedValue leaves C_ContoAA unchanged and
        ' keeps focus here.
        If Data9.SelectedValue Is Nothing Then
        Else
            ' On Error Resume Next skips a failing assignment and runs the next line, so focus
            ' still moves on.
            On Error Resume Next
            C_ContoAA = Data9.SelectedValue
            Data9.Text = Data9.GetItemText(Data9.SelectedItem)
            ' Focus chain Data8, Data9, ContributoAL: after the account is committed the cursor
            ' jumps to ContributoAL.
            ContributoAL.Focus()
        End If
    End Sub
	
	Private Sub Data9_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data9.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			'GESTIONE ENTER = TAB
			On Error Resume Next
			If Not IsNt(C_ContoAA) Then ContributoAL.Focus()
		End If
	End Sub
	
	Private Sub Data9_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data9.Enter
		With Data9
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Data10_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Data10.SelectionChangeCommitted
        If Data10.SelectedValue Is Nothing Then
        Else
            On Error Resume Next
            ' Same pattern as Data9: the committed id goes into C_ContoDOv, and the chain
            ' continues to Data11.
            C_ContoDOv = Data10.SelectedValue
            Data10.Text = Data10.GetItemText(Data10.SelectedItem)
            Data11.Focus()
        End If
    End Sub
	
	Private Sub Data10_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data10.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			'GESTIONE ENTER = TAB
			On Error Resume Next
			If Not IsNt(C_ContoDOv) Then Data11.Focus()
		End If
	End Sub
	
	Private Sub Data10_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data10.Enter
		With Data10
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Data11_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Data11.SelectionChangeCommitted
        If Data11.SelectedValue Is Nothing Then
        Else
            On Error Resume Next
            ' Stores the pick in C_ContoAOv; this chain ends at ContributoOngV.
            C_ContoAOv = Data11.SelectedValue
            Data11.Text = Data11.GetItemText(Data11.SelectedItem)
            ContributoOngV.Focus()
        End If
    End Sub
	
	Private Sub Data11_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data11.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			'GESTIONE ENTER = TAB
			On Error Resume Next
			If Not IsNt(C_ContoAOv) Then ContributoOngV.Focus()
		End If
	End Sub
	
	Private Sub Data11_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data11.Enter
		With Data11
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Data12_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Data12.SelectionChangeCommitted
        If Data12.SelectedValue Is Nothing Then
        Else
            On Error Resume Next
            ' Stores the pick in C_ContoDO; this chain continues to Data13.
            C_ContoDO = Data12.SelectedValue
            Data12.Text = Data12.GetItemText(Data12.SelectedItem)
            Data13.Focus()
        End If
    End Sub
	
	Private Sub Data12_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data12.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			'GESTIONE ENTER = TAB
			On Error Resume Next
			If Not IsNt(C_ContoDO) Then Data13.Focus()
		End If
	End Sub
	
	Private Sub Data12_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data12.Enter
		With Data12
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Data13_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Data13.SelectionChangeCommitted
        If Data13.SelectedValue Is Nothing Then
        Else
            On Error Resume Next
            C_ContoAO = Data13.SelectedValue
            Data13.Text = Data13.GetItemText(Data13.SelectedItem)
            ' Data13 is last in its chain, so focus goes to Command1.
            Command1.Focus()
        End If
    End Sub
	
	Private Sub Data13_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data13.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			'GESTIONE ENTER = TAB
			On Error Resume Next
			If Not IsNt(C_ContoAO) Then Command1.Focus()
		End If
	End Sub
	
	Private Sub Data13_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data13.Enter
		With Data13
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
		' LCase plus Like with no wildcard matches only the text seleziona, in any letter case. In
		' that case, or when the box is empty, the short title of project C_Progetto is proposed.
		If IsNt(Description.Text) Or LCase(Description.Text) Like "seleziona" Then Description.Text = F_TitoloBreve(C_Progetto)
		With Description
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			' The text is copied to C_descrizione before the check, so an empty entry also clears
			' the stored description, and focus stays until some text is given.
			C_descrizione = Description.Text
			If IsNt(C_descrizione) Then Exit Sub
			DataCombo3.Focus()
		End If
	End Sub
	
	Private Sub Data1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Data1.SelectionChangeCommitted
        If Data1.SelectedValue Is Nothing Then
        Else
            On Error Resume Next
            C_ContoDd = Data1.SelectedValue
            Data1.Text = Data1.GetItemText(Data1.SelectedItem)
            Data2.Focus()
        End If
    End Sub
	
	Private Sub Data1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			'GESTIONE ENTER = TAB
			On Error Resume Next
			If Not IsNt(C_ContoDd) Then Data2.Focus()
		End If
	End Sub
	
	Private Sub Data1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data1.Enter
		With Data1
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Data2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Data2.SelectionChangeCommitted
        If Data2.SelectedValue Is Nothing Then Exit Sub
        'GESTIONE ENTER = TAB
        On Error Resume Next
        ' C_ContattoD must be stored first, because F_Badge and F_IdContoContatti below both read
        ' it.
        C_ContattoD = Data2.SelectedValue
        Data2.Text = Data2.GetItemText(Data2.SelectedItem)
        If Not IsNt(C_ContattoD) Then
            N_Badge = F_Badge(C_ContattoD) 'PER ERRORE FOCUS
            Data3.Focus()
        End If
        ' Same rule as Data8_Leave: the Data1 account is taken from the contact when none is set,
        ' or when F_Anagrafica is true for the current one.
        If Not IsNt(C_ContoDd) Then
            If F_Anagrafica(C_ContoDd) Then
                C_ContoDd = F_IdContoContatti(C_ContattoD)
                Data1.Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoDd)
            End If
        Else
            C_ContoDd = F_IdContoContatti(C_ContattoD)
            Data1.Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoDd)
        End If
        ' Focus is set to Data3 again after the account lookup, whatever the outcome above,
        ' including when no contact is stored.
        Data3.Focus()
    End Sub
	
	Private Sub Data2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Data2.KeyUp
		' F3 without Shift clears the chosen contact and Id_Fornitore to 0, then opens the
		' anagrafica form. This form is hidden, not closed, so its other values are kept.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            C_ContattoD = 0
            Id_Fornitore = 0
            TreatForms.LoadForm("anagrafica", True)
			Me.Hide()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	
	Private Sub Data2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data2.Enter
		With Data2
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Data2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			'GESTIONE ENTER = TAB
			On Error Resume Next
			' Enter repeats the badge and account lookup of the selection handler, so typing a
			' name and pressing Enter gives the same result. Focus moves to Data3 even when no
			' contact is stored.
			If Not IsNt(C_ContattoD) Then
				N_Badge = F_Badge(C_ContattoD) 'PER ERRORE FOCUS
				If Not IsNt(C_ContoDd) Then
					If F_Anagrafica(C_ContoDd) Then
						C_ContoDd = F_IdContoContatti(C_ContattoD)
						Data1.Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoDd)
					End If
				Else
					C_ContoDd = F_IdContoContatti(C_ContattoD)
					Data1.Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoDd)
				End If
			End If
			Data3.Focus()
		End If
	End Sub
	
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        ' Contratto is enabled only when the currency is set and numeric. For example, an id of 3
        ' passes, while a non-numeric value leaves Contratto disabled.
        If Not IsNt(C_Valuta) And IsNumeric(C_Valuta) Then
            Contratto.Enabled = True
            Contratto.Focus()
        End If
    End Sub
	
	Private Sub DataCombo3__KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo3.KeyUp
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
			' F3 needs a site in C_Sede, which is passed to the InsValute form through Id_sede;
			' without one the key is ignored.
			If IsNt(C_Sede) Then Exit Sub
			Id_sede = C_Sede
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            TreatForms.LoadForm("InsValute", True)
			Me.Hide()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	
	Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
		' Each time the box gets focus, the currency is reset to the project's value from
		' F_ValutaReport and its description is shown, overwriting any earlier choice.
		C_Valuta = F_ValutaReport(C_Progetto)
		DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		With DataCombo3
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Tab (9) is handled as well as Enter, with the same numeric test as the selection
		' handler.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNt(C_Valuta) Or Not IsNumeric(C_Valuta) Then Exit Sub
			Contratto.Enabled = True
			Contratto.Focus()
		End If
	End Sub
	
	Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave
		On Error Resume Next
		' On leaving, the text is restored to the description of the stored id, so typing that
		' matched nothing is discarded.
		If Not IsNt(C_Valuta) Then DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
	End Sub
	
	Private Sub I_Contratto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Translation runs before any On Error Resume Next, so an error there goes to the caller
        ' instead of being skipped.
        TraduciFormI_Contratto()
        On Error Resume Next
        Azzera()
        On Error Resume Next
        ' Errors while filling any combo are skipped, so one failing query does not stop the
        ' others from loading.
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        On Error Resume Next
        On Error Resume Next
        sql = "select valute.id, valute.descrizione from valute"
        sql = sql & vbCrLf & " order by valute.descrizione"
        CaricaCB(DataCombo3, sql, "descrizione", "id")
        On Error Resume Next
        ' Only projects with id above 10000001 are listed, sorted by short title then description;
        ' the short title is shown and id is the value.
        CaricaCB(DcProgetto, "SELECT ID, TitoloBreve, Description, ProjectLocation, KindOfProject From progetti where id > 10000001 ORDER BY TitoloBreve, Description ", "TitoloBreve", "id")
        On Error Resume Next
        ' Contacts of type 6 or 20 are listed with name and badge joined by a space. The same
        ' query fills Data2, Data5 and Data8, so all three offer the same list.
        sql = "SELECT  "
        sql = sql & vbCrLf & " IdContatto, "
        sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
        sql = sql & vbCrLf & " From contatti "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idtipoanagrafica= 6"
        sql = sql & vbCrLf & " or idtipoanagrafica= 20"
        sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaCB(Data2, sql, "nomesocietà", "idcontatto")
        CaricaCB(Data5, sql, "nomesocietà", "idcontatto")
        CaricaCB(Data8, sql, "nomesocietà", "idcontatto")

        ' First account list, shared by Data4, Data12, Data7, Data10 and Data1; each shows name
        ' plus contoreport and uses idconto as its value.
        sql = "SELECT  "
        sql = sql & vbCrLf & " IdConto, "
        sql = sql & vbCrLf & " Nomeconto + ' ' + contoreport as nomeconto "
        sql = sql & vbCrLf & " From conti "
        sql = sql & vbCrLf & " where ("

        ' The account from F_CreditoContratto, if any, is added as its own clause ending in or,
        ' which stays valid because the fixed clauses always follow. If it returns 15, the text
        ' reads (idconto= 15) or (idgruppi like 'C.%' and idmastro = 3).
        If Not IsNt(F_CreditoContratto()) Then
            sql &= vbCrLf & " (idconto= " & F_CreditoContratto()
            sql &= vbCrLf & ") or"
        End If

        sql = sql & vbCrLf & " (idgruppi like 'C.%' and idmastro = 3)"

        ' Accounts with idmastro above 4 are included, except the three returned by
        ' Id_contoApertura, Id_contoChiusuraP and Id_contoChiusuraE.
        sql = sql & vbCrLf & " or (idmastro > 4"
        sql = sql & vbCrLf & " and not idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & " and not idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & " and not idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )"
        ' This exclusion sits outside the outer parentheses, so it removes every C.IV group
        ' account of mastro 3, even the one added from F_CreditoContratto.
        sql = sql & vbCrLf & ") and not (idgruppi like 'C.IV%' and idmastro = 3)"
        sql = sql & vbCrLf & " ORDER BY Nomeconto + ' ' + contoreport"

        CaricaCB(Data4, sql, "nomeconto", "idconto")
        CaricaCB(Data12, sql, "nomeconto", "idconto")
        CaricaCB(Data7, sql, "nomeconto", "idconto")
        CaricaCB(Data10, sql, "nomeconto", "idconto")

        CaricaCB(Data1, sql, "nomeconto", "idconto")

        ' Second account list, shared by Data6, Data9, Data13, Data11 and Data3.
        sql = "SELECT  "
        sql = sql & vbCrLf & " IdConto, "
        sql = sql & vbCrLf & " Nomeconto + ' ' + contoreport as nomeconto "
        sql = sql & vbCrLf & " From conti "
        sql = sql & vbCrLf & " where "

        ' Each of F_CdoEf, F_CdoOng and F_CdoCp that returns a value adds idconto= value followed
        ' by or. When none of them does, the where clause begins directly with the A.1.6 clause.
        If Not IsNt(F_CdoEf()) Then
            sql &= vbCrLf & " idconto= " & F_CdoEf()
            sql &= vbCrLf & " or"
        End If

        If Not IsNt(F_CdoOng()) Then
            sql &= vbCrLf & " idconto= " & F_CdoOng()
            sql &= vbCrLf & " or"
        End If

        If Not IsNt(F_CdoCp()) Then
            sql &= vbCrLf & " idconto= " & F_CdoCp()
            sql &= vbCrLf & " or"
        End If

        ' like with no wildcard compares the whole group code, so only these five exact groups of
        ' mastro 1 match, not their subgroups.
        sql = sql & vbCrLf & " (idgruppi like 'A.1.6' and idmastro = 1)"
        sql = sql & vbCrLf & " or (idgruppi like 'A.1.1' and idmastro = 1)"
        sql = sql & vbCrLf & " or (idgruppi like 'A.1.7' and idmastro = 1)"
        sql = sql & vbCrLf & " or (idgruppi like 'A.1.8' and idmastro = 1)"
        sql = sql & vbCrLf & " or (idgruppi like 'A.1.9' and idmastro = 1)"
        sql = sql & vbCrLf & " or ( idmastro > 4"
        sql = sql & vbCrLf & " and not idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & " and not idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & " and not idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " ORDER BY Nomeconto + ' ' + contoreport"
        CaricaCB(Data6, sql, "nomeconto", "idconto")
        CaricaCB(Data9, sql, "nomeconto", "idconto")
        CaricaCB(Data13, sql, "nomeconto", "idconto")
        CaricaCB(Data11, sql, "nomeconto", "idconto")
        CaricaCB(Data3, sql, "nomeconto", "idconto")

    End Sub

    Private Sub I_Contratto_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' Back_Form runs when the form closes, and any error it raises is ignored.
        Back_Form()
    End Sub
End Class
