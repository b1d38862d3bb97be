' Shows and saves one on-site donor receipt stored in the Transfershq table. Visualizza copies a
' stored row into the form's boxes and into module variables (C_ProgettoRendiconto, C_contobanca,
' C_SedeCompetenza, C_SedeAmm, C_Valuta_2). SalvataggioIncassoInLoco writes those same variables
' and boxes back, so a save depends on the values Visualizza or other code left in them.
' Carica_Conti and Carica_ContiTutti fill the bank-account combo from two account filters,
' switched with F8 and F9. The language combo sets Id_LinguaClient and relabels the form.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Friend Class TransferhqLocoIncassoDonor
	Inherits System.Windows.Forms.Form
	
#Region "Windows Form Designer generated code "
#End Region 
	
	''' <summary>
	''' Fills the form from the Transfershq row whose id is Id_Transferhq, reading most columns by
	''' ordinal position, so a change in the table's column order changes what lands in each box. An
	''' empty Id_Transferhq does nothing, and a missing row only restores the cursor.
	''' </summary>
	Private Sub Visualizza()
		
		If IsNothing.IsNt(Id_Transferhq) Then Exit Sub
		
		Cursor = System.Windows.Forms.Cursors.AppStarting
		
		Dim rs1 As New ADODB.Recordset
		
		rs1.Open("Select * from Transfershq where id=" & Id_Transferhq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		
		If rs1.EOF = True Then
			rs1.Close()
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		
		
		If Not IsNothing.IsNt(rs1.Fields(1).Value) Then
			Iddate.Text = rs1.Fields(1).Value
		End If
		
		If Not IsNothing.IsNt(rs1.Fields(4).Value) Then NetTransferred.Text = FormatNumber(rs1.Fields(4).Value, 2)
		If Not IsNothing.IsNt(rs1.Fields(5).Value) Then grossbirr.Text = FormatNumber(rs1.Fields(5).Value, 2)
		If Not IsNothing.IsNt(rs1.Fields(8).Value) Then ExchangeRate.Text = FormatNumber(rs1.Fields(8).Value, 6)
		' A missing transaction number shows as 0, and that 0 is the value
		' SalvataggioIncassoInLoco later searches on.
		If Not IsNothing.IsNt(rs1.Fields(9).Value) Then Numerotransazione.Text = rs1.Fields(9).Value Else Numerotransazione.Text = 0
		
		
		If Not IsNothing.IsNt(rs1.Fields(10).Value) Then
			' The project id stays in C_ProgettoRendiconto for the currency choice below and for
			' the save; a null column stores 0.
			C_ProgettoRendiconto = rs1.Fields(10).Value
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
		Else
			C_ProgettoRendiconto = 0
		End If
		
		If Not IsNothing.IsNt(rs1.Fields(11).Value) Then
			C_contobanca = rs1.Fields(11).Value
			If Not IsNothing.IsNt(C_contobanca) Then
				DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca)
			End If
			'Aggiunto 20/10/2015
		End If
		
		' Carica_Conti fills the account list and reselects C_contobanca, which the block above
		' has already set from column 11, so the combo shows the stored record's account.
		If Not IsNothing.IsNt(rs1.Fields(11).Value) Then
			Carica_Conti()
			C_contobanca = rs1.Fields(11).Value
			If Not IsNothing.IsNt(C_contobanca) Then
				DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca)
			End If
			'Aggiunto 20/10/2015
		End If
		
		If Not IsNothing.IsNt(rs1.Fields(18).Value) Then
			C_SedeCompetenza = rs1.Fields(18).Value
			If Not IsNothing.IsNt(C_SedeCompetenza) Then
				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
			End If
		End If
		
		' If IdSedeAmm is empty, manage it as if IdSedeAmm and the Sede Competenza where the same.
		If Not IsNothing.IsNt(rs1.Fields("IdSedeAmm").Value) Then
			C_SedeAmm = rs1.Fields("IdSedeAmm").Value
		Else
			C_SedeAmm = C_SedeCompetenza
		End If
		'References 12-01-2016
		If Not IsNothing.IsNt(rs1.Fields(17).Value) Then
			C_Valuta_2 = rs1.Fields(17).Value
		Else
			C_Valuta_2 = 0
		End If
		
		' The currency list comes from the sede of competence; for project 10000001 it is loaded
		' again with the list for Id_SedeGlobale, replacing the first load.
		CaricaCB(DataCombo3, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
		If C_ProgettoRendiconto = 10000001 Then CaricaCB(DataCombo3, StringaCaricaValute(Id_SedeGlobale), "descrizione", "id")
		
		' From here to the end errors are skipped without a message, so a failing lookup leaves
		' its box unchanged and the method still reaches Close and the cursor reset.
		On Error Resume Next
		DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2)
		
		If Not IsNothing.IsNt(rs1.Fields(20).Value) Then
			C_sede_1 = rs1.Fields(20).Value
		End If
		
		
		' Combo7 shows the account name for F_AvereIntroitiDonor and does not depend on the record
		' read.
		Combo7.Text = CaricaValore("conti", "Nomeconto", "idconto", F_AvereIntroitiDonor()) 'o AvereIntroitiDonor
		
		rs1.Close()
		
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub

''' <summary>
''' Saves the form as a Transfershq row keyed by transaction number. Gross and net both take
''' NetTransferred, charges and second-currency fields get fixed values (0, rate 1), the bank
''' account comes from F_ContoInvii rather than the combo, and origin and destination both take
''' C_SedeAmm.
''' </summary>
Private Sub SalvataggioIncassoInLoco()
		
		' Val reads only the leading number ("12a" gives 12, empty gives 0), and the invariant
		' culture keeps a point as decimal separator in the SQL text.
		TblInput = "Select * from Transfershq where numerotransazione =" & Val(Numerotransazione.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
		
		rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' A value that does not convert (an empty rate) shows its message and releases the
		' recordset with its new row, so the next save can open it again.
		On Error GoTo ErrSalvataggio
		' With no matching row a new one is added; otherwise the first match is overwritten, so
		' saving twice with the same number edits one row.
		If rrcd1.EOF Then
			rrcd1.AddNew()
		End If
		
	With rrcd1
            .Fields("Iddate").Value = Iddate.Text
		.Fields("grossTransferred").Value = NetTransferred.Text
		.Fields("Transfercharges").Value = 0
		.Fields("NetTransferred").Value = NetTransferred.Text
            .Fields("grossbirr").Value = grossbirr.Text
		.Fields("bankcharges").Value = 0
            .Fields("Received").Value = grossbirr.Text
            ' CDbl parses with the current culture; rounding to 6 places matches the 6 decimals
            ' Visualizza shows, e.g. 0.01834567 becomes 0.018346.
            .Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate.Text), 6)
		If Not IsNothing.IsNt(Numerotransazione.Text) Then .Fields("numerotransazione").Value = Numerotransazione.Text
		.Fields("idprogetto").Value = C_ProgettoRendiconto
		.Fields("IDContoBanca").Value = F_ContoInvii()
		.Fields("IDContoSpese").Value = 0
		.Fields("Valuta").Value = 0
		.Fields("ExchangeRateAltraValuta").Value = 1
		.Fields("AmountInCurrency").Value = 0
		.Fields("TransferChargesAV").Value = 0
		.Fields("ValutaCaricata").Value = C_Valuta_2
            .Fields("idsede").Value = C_SedeCompetenza
            .Fields("IdSede1").Value = Id_SedeGlobale
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0
            .Fields("idorigine").Value = C_SedeAmm
            .Fields("IdDestinazione").Value = C_SedeAmm
		
	End With
		
		' The first Update lets the database assign IdAutonumber to a new row; id is then built
		' from it, e.g. IdSede1 5 and IdAutonumber 321 give 50000321, and the second Update stores
		' it. An existing row gets its id rebuilt the same way.
		rrcd1.Update()
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
		rrcd1.Update()
		
		' On success Close_rrcd is called; the handler below closes rrcd1 directly.
		Close_rrcd()
		
		Exit Sub
ErrSalvataggio:
		MsgBox(Err.Description)
		' State 0 is adStateClosed and EditMode 0 is adEditNone, so a pending AddNew or edit is
		' cancelled before the recordset is closed.
		If rrcd1.State <> 0 Then
			If rrcd1.EditMode <> 0 Then rrcd1.CancelUpdate()
			rrcd1.Close()
		End If
	End Sub
	
	''' <summary>
	''' Builds the account list: accounts matching StringaFinCashLoco, plus the F_ContoInvii account
	''' when it is set, minus those whose ContoReport ends in .0 or .00, sorted by the shown text.
	''' </summary>
	Private Sub Carica_Conti()

        stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"

        TblInput = "select "
            ' Conto
            TblInput = TblInput & " conti.IdConto, "
                ' Descrizione
                TblInput = TblInput & " NomeConto + ' ' +  contoreport  as nomeconto"
            ' Oggetto Da
            TblInput = TblInput & " from conti "
            ' Condizione
            TblInput = TblInput & " where "
            ' Tipo di conto
            TblInput = TblInput & "( "
            TblInput = TblInput & StringaFinCashLoco()
            ' Se è valorizzato il conto Ultima distribuzione aggiungilo.
            If Not IsNothing.IsNt(F_ContoInvii) Then
                TblInput = TblInput & " or conti.idconto = " & F_ContoInvii
            End If
        ' The closing parenthesis groups the OR terms; since AND binds tighter than OR, without it
        ' the exclusion would apply only to the last alternative.
        TblInput = TblInput & ")  " & stringa
        ' Ordine
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport  "

        On Error GoTo errore

        ' On failure the handler shows the message and Resume Next continues after CaricaCB, so
        ' the reselection of C_contobanca still runs.
        CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")

        On Error Resume Next

        If Not IsNothing.IsNt(C_contobanca) Then
            DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca)
        End If

        Exit Sub
errore:

        MsgBox(Err.Description)
        Resume Next
    End Sub
	
	
	''' <summary>
	''' F8 loads the list through Carica_ContiTutti and F9 returns to Carica_Conti. Shift is a
	''' Boolean turned into Short (True gives -1), so Shift = 0 means Shift is not held; Ctrl and
	''' Alt are not checked.
	''' </summary>
	Private Sub DCBanca1_KeyUp(sender As Object, eventArgs As KeyEventArgs) Handles DCBanca1.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.Shift
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			Carica_ContiTutti()
			If Not IsNothing.IsNt(C_contobanca) Then
				DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca)
			End If
		End If
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			Carica_Conti()
			If Not IsNothing.IsNt(C_contobanca) Then
				DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Same query and reselection as Carica_Conti, but the account filter comes from StringaFinCash
	''' instead of StringaFinCashLoco.
	''' </summary>
	Private Sub Carica_ContiTutti()

        stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"

        TblInput = "select "
            ' Conto
            TblInput = TblInput & " conti.IdConto, "
                ' Descrizione
                TblInput = TblInput & " NomeConto + ' ' +  contoreport  as nomeconto"
            ' Oggetto Da
            TblInput = TblInput & " from conti "
            ' Condizione
            TblInput = TblInput & " where "
            ' Tipo di conto
            TblInput = TblInput & "( "
            TblInput = TblInput & StringaFinCash()
            ' Se è valorizzato il conto Ultima distribuzione aggiungilo.
            If Not IsNothing.IsNt(F_ContoInvii) Then
                TblInput = TblInput & " or conti.idconto = " & F_ContoInvii
            End If
        TblInput = TblInput & ")  " & stringa
        ' Ordine
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport  "

        On Error GoTo errore

        CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")

        On Error Resume Next

        If Not IsNothing.IsNt(C_contobanca) Then
            DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca)
        End If

        Exit Sub
errore:

        MsgBox(Err.Description)
        Resume Next
    End Sub
	
	
	
	''' <summary>
	''' A non-empty choice hides the combo, stores the code in Id_LinguaClient and relabels the form
	''' at once.
	''' </summary>
	Private Sub ComboLingua_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles ComboLingua.SelectedIndexChanged
		If ComboLingua.Text <> "" Then
			ComboLingua.Visible = False
			Id_LinguaClient = ComboLingua.Text
			TraduciFormTransferhqLocoIncassoDonor()
		End If
	End Sub
	
	''' <summary>
	''' The list is cleared and refilled on each focus so entries do not pile up; the current
	''' language from F_Lingua("") is preselected with all its text selected, so typing replaces it.
	''' </summary>
	Private Sub ComboLingua_Enter(eventSender As Object, eventArgs As EventArgs) Handles ComboLingua.Enter
		
		On Error Resume Next
		With ComboLingua
			.Items.Clear()
			.Items.Add("EN")
			.Items.Add("ES")
			.Items.Add("IT")
			.Text = F_Lingua("")
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub ComboLingua_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles ComboLingua.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Key codes are compared with character codes here; for Enter (13) and Tab (9) the two
		' coincide.
		If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
			If ComboLingua.Text <> "" Then
				ComboLingua.Visible = False
				Id_LinguaClient = ComboLingua.Text
				TraduciFormTransferhqLocoIncassoDonor()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Errors are skipped, so a missing control does not stop the rest of the relabelling. IT has
	''' no case of its own and takes the Case Else labels; PO and FR are not offered by the combo
	''' but apply when Id_LinguaClient holds them.
	''' </summary>
	Private Sub TraduciFormTransferhqLocoIncassoDonor()
		
		On Error Resume Next
		
		Select Case Id_LinguaClient
			
			Case "EN"
				Frame1.Text = "Contra Value in €"
                GroupBox1.Text = "Contra Value in €"
            Label1.Text = "Date"
            Label10.Text = "Amount"
            Label11.Text = "Record no."
            Label12.Text = "Rate"
            Label13.Text = "To Account."
            Label14.Text = "Currency"
            Label15.Text = "Amount"
            Label18.Text = "Currency"
            Label2.Text = "Project"
            Label21.Text = "Cash from Donor"
            Label22.Text = "Branch"
            Label3.Text = "Account Payable v/Donor"
            Label4.Text = "Record no."
            Label5.Text = "Field charged"
            Label6.Text = "Donor"
            Label7.Text = "Currency"
            Label8.Text = "Amount"
            Label9.Text = "Description"
            Case "ES"
                Frame1.Text = "Contravalor en €"
                GroupBox1.Text = "Contravalor en €"
            Label1.Text = "Fecha"
            Label10.Text = "Quantia"
            Label11.Text = "Registro N."
            Label12.Text = "Tarifa"
            Label13.Text = "A la cuenta."
            Label14.Text = "Moeda"
            Label15.Text = "Quantia"
            Label18.Text = "Moeda"
            Label2.Text = "Projeto"
            Label21.Text = "Efectivo del Donante"
            Label22.Text = " Filial"
            Label3.Text = "Conta a Pagar v/Doador"
            Label4.Text = "Registro N."
            Label5.Text = "Filial cobrada"
            Label6.Text = "Donante"
            Label7.Text = "Moeda"
            Label8.Text = "Quantia"
            Label9.Text = "Descripción"
            Case "PO"
                Frame1.Text = "Contra Valor em €"
                GroupBox1.Text = "Contra Valor em €"
            Label1.Text = "Data"
            Label10.Text = "Cantidad"
            Label11.Text = "Registro Nr."
            Label12.Text = "Tasso"
            Label13.Text = "Para conta."
            Label14.Text = "Divisa"
			Label15.Text = "Cantidad"
			Label18.Text = "Divisa"
            Label2.Text = "Proyecto"
            Label21.Text = "Dinheiro de Doadores"
            Label22.Text = "Rama"
            Label3.Text = "Cuenta por pagar v/Donante"
            Label4.Text = "Registro Nr."
            Label5.Text = "Oficina cargada"
            Label6.Text = "Doador"
            Label7.Text = "Divisa"
            Label8.Text = "Cantidad"
            Label9.Text = "Descrição"
            Case "FR"
                Frame1.Text = "Contre-valeur en €"
                GroupBox1.Text = "Contre-valeur en €"
            Label1.Text = "Date"
            Label10.Text = "Montant"
            Label11.Text = "Enregistrez Nr."
            Label12.Text = "Taux"
            Label13.Text = "À comptes"
            Label14.Text = "Devise"
            Label15.Text = "Montant"
            Label18.Text = "Devise"
            Label2.Text = "Projet"
            Label21.Text = "Trésorerie provenant des donateurs"
            Label22.Text = "Oficine"
            Label3.Text = "Compte à payer contre le donateur"
            Label4.Text = "Enregistrez Nr."
            Label5.Text = "Champ chargé"
            Label6.Text = "Donateur"
            Label7.Text = "Devise"
            Label8.Text = "Montant"
            Label9.Text = "Description"
            Case Else
                Frame1.Text = "Controvalore in €"
                GroupBox1.Text = "Controvalore in €"
		Label1.Text = "Data"
            Label10.Text = "Importo"
            Label11.Text = "Record Nr."
            Label12.Text = "Tasso"
            Label13.Text = "Al Conto"
            Label14.Text = "Valuta"
            Label15.Text = "Importo"
            Label18.Text = "Valuta"
            Label2.Text = "Progetto"
            Label21.Text = "Incasso Donor"
            Label22.Text = "Sede"
            Label3.Text = "Conto Debiti v/Donor"
            Label4.Text = "Record Nr."
            Label5.Text = "Field"
            Label6.Text = "Donor"
            Label7.Text = "Valuta"
            Label8.Text = "Importo"
            Label9.Text = "Descrizione"
		End Select
		
	End Sub
End Class
