' Corrects the contact on a pay slip and on the double-entry postings linked to it, and prepares
' the slip's entry fields. Its methods lock the slip header fields, set up as many as five
' local-charge input pairs from the charge table of an office's state, convert an amount at the
' exchange rate valid on the report date, and move focus between entry fields. Picking a contact
' in DataCombo1 fills the shared C_Contatto, badge and account values, and Correggi_IdContatto
' later writes C_Contatto to bustetesta and to the PartitaDoppia rows of the slip's payments.
' CaricaControlli and ControlliPersonalizzati share the Controlli counter, the C_Personalizza flag
' and the ArrOneri array, which record how many charge slots are active and which account each
' slot posts to. All database work uses ADODB recordsets on the connection cn, and several of
' those recordsets are not declared in these methods but are opened and closed inside one call.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Friend Class GestioneBustePagaLocoCorrezione_14
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents NrPr As System.Windows.Forms.TextBox
	Public WithEvents Label23 As System.Windows.Forms.Label
#End Region
	
    ''' <summary>
    ''' Reassigns the selected contact (C_Contatto) to the slip and to its postings. It returns
    ''' without touching the database when the contact, project, transaction number or
    ''' Sede_Passaggio is empty according to IsNothing.IsNt. Three writes follow in this order: the
    ''' transaction's own PartitaDoppia row, the bustetesta header for Id_Busta, then the
    ''' PartitaDoppia row of each payment in BusteTestaPagamento. Each of those postings gets the
    ''' new contact, a description, and the account and group derived from that contact.
    ''' </summary>
    Private Sub Correggi_IdContatto()
        Dim rs As Recordset
        rs = New Recordset
        If IsNothing.IsNt(C_Contatto) Then Exit Sub
        If IsNothing.IsNt(Cd_Progetto) Then Exit Sub
        If IsNothing.IsNt(NumeroTransazione.Text) Then Exit Sub
        If IsNothing.IsNt(Sede_Passaggio) Then Exit Sub
        ' This runs on every call before anything else. It touches every bustetesta row whose
        ' local office is null or 0, not only this slip, and gives each one the global office id.
        EseguiSqlComm("update bustetesta set idsedelocale = " & Identificasede.Id_SedeGlobale & " where idsedelocale is null or idsedelocale =0")

        ' The transaction number and office come from the form. The condition idcontatto > 0 keeps
        ' postings that have no contact out of the match. Only the first matching row is changed.
        sql = "Select * from PartitaDoppia"
        sql = sql & vbCrLf & " WHERE (NumeroTransazione = "
        sql = sql & vbCrLf & Val(NumeroTransazione.Text)
        sql = sql & vbCrLf & " and idsede = "
        sql = sql & vbCrLf & Sede_Passaggio
        sql = sql & vbCrLf & ") and  idcontatto >0"
        rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd4.EOF = False Then
        rrcd4("idContatto").Value = C_Contatto
        ' Descriptions are capped at 60 characters. If the full form reaches 61 or more, the
        ' shorter "Em." prefix is used and the text is cut to 60. For example, a 40-character name
        ' and a 10-character date give 11+40+2+10 = 63 in the test, so the stored text is "Em."
        ' plus name, space and date, which is 54 characters.
        If Len("Emolumento " & DataCombo1.Text & "  " & datareport.Text) < 61 Then
            rrcd4("Description").Value = "Emolumento " & DataCombo1.Text & " " & datareport.Text
        Else
            rrcd4("Description").Value = Mid("Em." & DataCombo1.Text & " " & datareport.Text, 1, 60)
        End If
        rrcd4("idContatto").Value = C_Contatto
        ' idconto must be written before IdGruppo, because the group is looked up from the account
        ' just stored in the row. Both values follow from the contact set above.
        rrcd4("idconto").Value = IdContoRiLeggi(rrcd4("idContatto").Value)
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)

        rrcd4.Update()
        End If
        rrcd4.Close()
        ' If no header row has this Id_Busta, the payment postings are skipped as well.
        sql = "SELECT * FROM bustetesta WHERE  idbusta = "
        sql = sql & vbCrLf & Id_Busta
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = True Then
            rs.Close()
        Else
            rs.MoveFirst()
            Id_Busta = rs("IdBusta").Value
            rs("idContatto").Value = C_Contatto
            rs.Update()
            rs.Close()
            ' rs is reused for a second query only after the header update has been saved and the
            ' recordset closed.
            sql = "SELECT * FROM BusteTestaPagamento WHERE idbusta = "
            sql = sql & vbCrLf & Id_Busta
            With rs
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Each payment carries its own transaction number and local office, so each one is
                ' matched to its own PartitaDoppia row. rrcd1 is opened and closed once per
                ' payment so that it is free for the next pass.
                Do While .EOF = False
                    sql = "Select * from PartitaDoppia"
                    sql = sql & vbCrLf & " where idcontatto > 0"
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " numerotransazione =" & rs("numerotransazione").Value
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " idsede =" & rs("idsedelocale").Value
                    rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF = False Then
                        ' The sql variable is reused here to hold the description text. The text
                        ' uses the posting's own report date rather than the form's datareport
                        ' field, and it is then capped at 60 characters as above.
                        sql = "Emolumento " & DataCombo1.Text & "  " & CDate(rrcd1("datareport").Value)
                        If Len(sql) < 61 Then

                            rrcd1("Description").Value = sql
                        Else
                            rrcd1("Description").Value = Mid(sql, 1, 60)
                        End If
                        rrcd1("idContatto").Value = C_Contatto
                        rrcd1("idconto").Value = IdContoRiLeggi(rrcd1("idContatto").Value)
                        rrcd1("IdGruppo").Value = Conto_Collegato(rrcd1("idconto").Value)
                        rrcd1.Update()
                    End If
                    rrcd1.Close()
                    .MoveNext()
                Loop
                rs.Close()
            End With
        End If
    End Sub

	
    ''' <summary>
    ''' Freezes the slip header fields. Each control gets the same fixed OLE background colour and
    ''' is disabled, so the date, project, item, offices, description, reference, currency, deposits
    ''' and gross IRPEF can no longer be edited.
    ''' </summary>
    Private Sub LockaControls()
        databusta.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        databusta.Enabled = False
        datareport.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        datareport.Enabled = False
        DcProgetto.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        DcProgetto.Enabled = False
        DCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        DCBItem.Enabled = False
        ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        ComboSede.Enabled = False
        ComboSedeAmm.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        ComboSedeAmm.Enabled = False
        CampoDes.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        CampoDes.Enabled = False
        CampoDes.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        CampoDes.Enabled = False
        Ref_nr.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        Ref_nr.Enabled = False
        DataCombo4.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        DataCombo4.Enabled = False
        eurodepositi.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        eurodepositi.Enabled = False
        IrpefLorda.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
        IrpefLorda.Enabled = False
    End Sub
	''' <summary>
	''' Rebuilds the five charge slots for the competent office. Each slot is a pair of boxes, Oneri
	''' and OneriOng, plus a label, and all start at "0,00", disabled and unlabelled. Rows of
	''' BustePagaLocoLocalCharges for the office's state fill the slots in query order: each row
	''' enables its pair, labels it and stores its idconto in ArrOneri at the slot index. Controlli
	''' ends as the number of slots filled, from 0 to 5. An empty C_SedeCompetenza returns before
	''' the query, and in that case the total is not recalculated.
	''' </summary>
	Private Sub CaricaControlli()
		
		Controlli = 0
		C_Personalizza = False
		Oneri0.Text = "0,00"
		OneriOng0.Text = "0,00"
		Oneri1.Text = "0,00"
		OneriOng1.Text = "0,00"
		Oneri2.Text = "0,00"
		OneriOng2.Text = "0,00"
		Oneri3.Text = "0,00"
		OneriOng3.Text = "0,00"
		
		Oneri4.Text = "0,00"
		OneriOng4.Text = "0,00"

        Controlli = 0
        C_Personalizza = False
        Oneri0.Text = "0,00"
        OneriOng0.Text = "0,00"
        Oneri1.Text = "0,00"

        OneriOng1.Text = "0,00"
        Oneri2.Text = "0,00"
        OneriOng2.Text = "0,00"

        Oneri3.Text = "0,00"
        OneriOng3.Text = "0,00"

        Oneri4.Text = "0,00"
        OneriOng4.Text = "0,00"
        OneriOng0.Enabled = False
        OneriOng1.Enabled = False
        OneriOng2.Enabled = False
        OneriOng3.Enabled = False
        OneriOng4.Enabled = False
        Oneri0.Enabled = False
        Oneri1.Enabled = False
        Oneri2.Enabled = False
        Oneri3.Enabled = False
        Oneri4.Enabled = False
        LabelOneri0.Text = ""
        LabelOneri1.Text = ""
        LabelOneri2.Text = ""
        LabelOneri3.Text = ""
        LabelOneri4.Text = ""
        Label24.Visible = True
        IrpefLorda.Visible = True
        IrpefLorda.ReadOnly = False
        LabelOneri0.Visible = True
        LabelOneri1.Visible = True
        LabelOneri2.Visible = True
        LabelOneri3.Visible = True
        LabelOneri4.Visible = True
        Label21.Visible = True
        Label99.Visible = True
        Label20.Visible = True

        If IsNothing.IsNt(C_SedeCompetenza) = True Then
            Exit Sub
        End If
        Dim sql As String
        sql = "select * from BustePagaLocoLocalCharges"
        Dim IdStatoSede As Double
        Dim rs As Recordset
        ' The charge table is keyed by state, so the office is first mapped to its IdStato through
        ' elencosedi.
        IdStatoSede = CaricaValore("elencosedi", "IdStato", "idsede", C_SedeCompetenza)
        sql = sql & "  where  idstato = " & IdStatoSede
        sql = sql & "  order by Comodoautonumbersede, idautonumber"
        rs = New Recordset
        With rs
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then
                C_Personalizza = False
                Controlli = 0
                IrpefLorda.Enabled = True
            Else
                ' There are only five slots, so rows after the fifth are ignored: Controlli
                ' reaching 5 ends the loop before MoveNext.
                Do While .EOF = False
                    C_Personalizza = True
                    IrpefLorda.Enabled = False
                    ArrOneri(Controlli) = rs.Fields("idconto").Value
                    Select Case Controlli
                        Case 0
                            Oneri0.Enabled = True
                            OneriOng0.Enabled = True
                            LabelOneri0.Text = rs("descrizione").Value
                        Case 1
                            Oneri1.Enabled = True
                            OneriOng1.Enabled = True
                            LabelOneri1.Text = rs("descrizione").Value
                        Case 2
                            Oneri2.Enabled = True
                            OneriOng2.Enabled = True
                            LabelOneri2.Text = rs("descrizione").Value
                        Case 3
                            Oneri3.Enabled = True
                            OneriOng3.Enabled = True
                            LabelOneri3.Text = rs("descrizione").Value
                        Case 4
                            Oneri4.Enabled = True
                            OneriOng4.Enabled = True
                            LabelOneri4.Text = rs("descrizione").Value
                    End Select
                    Controlli = Controlli + 1
                    If Controlli = 5 Then
                        Exit Do
                    End If
                    .MoveNext()
                Loop
                ' VisualizzaOneri runs only when at least one charge row was found. In that case
                ' gross IRPEF ends disabled, while with no rows it ends enabled.
                VisualizzaOneri()
                IrpefLorda.Enabled = False
            End If
        End With
		
		rs.Close()
		rs = Nothing
		
		' From here to the end of the method, runtime errors are skipped over instead of raised,
		' including an error thrown out of totale_busta.
		On Error Resume Next
		If Controlli < 5 Then
			' Only the no-charges case resets all five pairs again and re-enables gross IRPEF.
			' With 1 to 4 slots filled, the unused pairs keep the disabled "0,00" state set at the
			' top.
			If Controlli = 0 Then
				
				Oneri0.Text = "0,00"
				OneriOng0.Text = "0,00"
				Oneri1.Text = "0,00"
				
				OneriOng1.Text = "0,00"
				Oneri2.Text = "0,00"
				OneriOng2.Text = "0,00"
				
				Oneri3.Text = "0,00"
				OneriOng3.Text = "0,00"
				
				Oneri4.Text = "0,00"
                OneriOng4.Text = "0,00"
                OneriOng0.Enabled = False
                OneriOng1.Enabled = False
                OneriOng2.Enabled = False
                OneriOng3.Enabled = False
                OneriOng4.Enabled = False
                Oneri0.Enabled = False
                Oneri1.Enabled = False
                Oneri2.Enabled = False
                Oneri3.Enabled = False
                Oneri4.Enabled = False
                IrpefLorda.Enabled = True ' true
				
                Oneri0.Text = "0,00"
                OneriOng0.Text = "0,00"
                Oneri1.Text = "0,00"
                OneriOng1.Text = "0,00"

                Oneri2.Text = "0,00"
                OneriOng2.Text = "0,00"
                Oneri3.Text = "0,00"
                OneriOng3.Text = "0,00"
                Oneri4.Text = "0,00"
                OneriOng4.Text = "0,00"

            End If
        End If
        Call totale_busta()
	End Sub
	''' <summary>
	''' Does the same slot setup as CaricaControlli, with these differences: the state comes from
	''' C_SedeAmm while the empty check is on C_SedeCompetenza, rows are ordered by idautonumber
	''' only, and the slip total is not recalculated. With no rows, gross IRPEF keeps whatever
	''' enabled state it had before.
	''' </summary>
	Private Sub ControlliPersonalizzati()
		
		Controlli = 0
		C_Personalizza = False
		Oneri0.Text = "0,00"
		OneriOng0.Text = "0,00"
		Oneri1.Text = "0,00"
		OneriOng1.Text = "0,00"
		Oneri2.Text = "0,00"
		OneriOng2.Text = "0,00"
		Oneri3.Text = "0,00"
		OneriOng3.Text = "0,00"
		Oneri4.Text = "0,00"
		OneriOng4.Text = "0,00"
        OneriOng0.Enabled = False
        OneriOng1.Enabled = False
        OneriOng2.Enabled = False
        OneriOng3.Enabled = False
        OneriOng4.Enabled = False
        Oneri0.Enabled = False
        Oneri1.Enabled = False
        Oneri2.Enabled = False
        Oneri3.Enabled = False
        Oneri4.Enabled = False
        LabelOneri0.Text = ""
        LabelOneri1.Text = ""
        LabelOneri2.Text = ""
        LabelOneri3.Text = ""
        LabelOneri4.Text = ""
        Label24.Visible = True
        IrpefLorda.Visible = True
        IrpefLorda.ReadOnly = False
        LabelOneri0.Visible = True
        LabelOneri1.Visible = True
        LabelOneri2.Visible = True
        LabelOneri3.Visible = True
        LabelOneri4.Visible = True
        Label21.Visible = True
        Label99.Visible = True
        Label20.Visible = True
        If IsNothing.IsNt(C_SedeCompetenza) = True Then
            Exit Sub
        End If
        Dim sql As String
        Dim rs As Recordset
        sql = "select * from BustePagaLocoLocalCharges"

        sql = sql & " where  idstato = " & CaricaValore("elencosedi", "IdStato", "idsede", C_SedeAmm)
        sql = sql & "  order by idautonumber"
        rs = New Recordset
        With rs
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While .EOF = False
                IrpefLorda.Enabled = False
                C_Personalizza = True
                ArrOneri(Controlli) = rs.Fields("idconto").Value
                Select Case Controlli
                    Case 0
                        Oneri0.Enabled = True
                        OneriOng0.Enabled = True
                        LabelOneri0.Text = rs("descrizione").Value
                    Case 1
                        Oneri1.Enabled = True
                        OneriOng1.Enabled = True
                        LabelOneri1.Text = rs("descrizione").Value
                    Case 2
                        Oneri2.Enabled = True
                        OneriOng2.Enabled = True
                        LabelOneri2.Text = rs("descrizione").Value
                    Case 3
                        Oneri3.Enabled = True
                        OneriOng3.Enabled = True
                        LabelOneri3.Text = rs("descrizione").Value
                    Case 4
                        Oneri4.Enabled = True
                        OneriOng4.Enabled = True
                        LabelOneri4.Text = rs("descrizione").Value
                End Select
                Controlli = Controlli + 1
                If Controlli = 5 Then
                    Exit Do
                End If
                .MoveNext()
            Loop
            Call .Close()
        End With
        If C_Personalizza = True Then
            VisualizzaOneri()
        End If
    End Sub
	''' <summary>
	''' Multiplies importo by the rate of the currency in DataCombo4 that is valid on the report
	''' date, and returns the result rounded to 2 decimals. It returns 0 when the report date is not
	''' a valid date or is empty, when TextValuta or importo is empty, or when no rate row matches.
	''' importo is only read, never changed.
	''' </summary>
	Private Function CambioInv(ByRef importo As Decimal) As Decimal
		
		
		CambioInv = 0
		If Not IsDate(datareport.Text) Or IsNothing.IsNt(datareport) Then Exit Function
		
		If IsNothing.IsNt(TextValuta) Then Exit Function
		If IsNothing.IsNt(importo) Then Exit Function
		
		sql = "select * from   "
		' F_UsaUic chooses between the two rate tables, and both are queried with the same
		' columns.
		If ValutaIdeale.F_UsaUic() Then
			sql = sql & vbCrLf & "CambiUIC  "
		Else
			sql = sql & vbCrLf & "CambiInfoEuro  "
		End If
		sql = sql & vbCrLf & "where ("
		' Each "<" or "=" pair makes that end of the period inclusive, so a rate whose inizio or
		' fine equals the report date still matches.
		sql = sql & vbCrLf & "(inizio <" & StringaData(CDate(datareport.Text))
		sql = sql & vbCrLf & " or inizio = " & StringaData(CDate(datareport.Text)) & ")"
		sql = sql & vbCrLf & "and  "
		sql = sql & vbCrLf & "(fine >" & StringaData(CDate(datareport.Text))
		sql = sql & vbCrLf & " or fine = " & StringaData(CDate(datareport.Text)) & ")"
		sql = sql & vbCrLf & ") AND "
		sql = sql & vbCrLf & "("
		' Single quotes in the currency code are doubled so the text stays one SQL string literal.
		sql = sql & vbCrLf & "isovaluta like  '" & Replace(DataCombo4.Text, "'", "''")
		sql = sql & "' )"
		rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		Dim Tasso As Decimal
		' Errors are ignored from here on, so a failing read of Tasso skips to the next statement
		' instead of raising.
		On Error Resume Next
		If rrcd30.EOF Or rrcd30.BOF = True Then
			CambioInv = 0
		Else
			If IsNothing.IsNt(rrcd30("Tasso").Value) = False Then
				Tasso = rrcd30("Tasso").Value
			End If
			If IsNothing.IsNt(Tasso) Then
				CambioInv = 0
			Else
				' Only the first matching row's rate is used. Math.Round on a Decimal rounds a
				' midpoint to the even digit, so 100 × 0.98765 = 98.765 gives 98.76.
				CambioInv = Math.Round((importo + 0) * Tasso, 2)
			End If
		End If
		rrcd30.Close()
		
	End Function
	Private Sub Acconti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Acconti.Enter
        ' An empty advance box is prefilled with the current balance text. The whole text is then
        ' selected, so typing replaces it.
        If IsNothing.IsNt(Acconti.Text) Then Acconti.Text = Balance.Text
        With Acconti
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
		
			databusta.Focus()
	End Sub
	''' <summary>
	''' Enter (character code 13) is marked handled so the combo does not process it, and focus
	''' moves on to the slip date, just as it does after a selection change.
	''' </summary>
	Private Sub Combo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			databusta.Focus()
		End If
	End Sub
	''' <summary>
	''' Picking a contact stores its id in the shared C_Contatto, which Correggi_IdContatto later
	''' writes. The displayed text is reset to the item's display text. The badge number, badge id
	''' and the two account ids are then read for that contact, and only after that is the slip date
	''' enabled and focused. Nothing happens when no value is selected.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
		If DataCombo1.SelectedValue Is Nothing Then Exit Sub
		C_Contatto = DataCombo1.SelectedValue
		DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
		
		If IsNothing.IsNt(C_Contatto) = False Then
			
			'F_Badge prende il codice badge relativo al contatto
			N_Badge = F_Badge(C_Contatto)
			Id_Badge = C_Contatto
			Variabile_passaggio = C_Contatto
			C_Conto = IdContoRiLeggi(Variabile_passaggio)
			c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
			databusta.Enabled = True
			databusta.Focus()
			
		End If
    End Sub
    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter

        With DataCombo1
            .SelectionStart = 0
            .SelectionLength = Len(DataCombo1.Text)
        End With
    End Sub
    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter repeats the SelectionChangeCommitted lookups for the contact already held in
        ' C_Contatto, so pressing Enter without a new pick refreshes the badge and accounts. With
        ' no contact stored, it only swallows the key.
        If KeyAscii = 13 Then
            e.Handled = True
            If IsNothing.IsNt(C_Contatto) = False Then
                'leggere badge , IdContoRiLeggi, IdContoRiLeggi_1 lasciando valore originale in c_contatto
                'F_Badge prende il codice badge relativo al contatto
                N_Badge = F_Badge(C_Contatto)
                Id_Badge = C_Contatto
                Variabile_passaggio = C_Contatto
                C_Conto = IdContoRiLeggi(Variabile_passaggio)
                c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
                databusta.Enabled = True
                databusta.Focus()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Selecting all text on entry lets typing replace the current item text, as in the other Enter
    ''' handlers.
    ''' </summary>
    Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        DCBItem.SelectionStart = 0
        DCBItem.SelectionLength = Len(DCBItem.Text)
    End Sub
End Class
