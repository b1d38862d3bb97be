' Lets the user pick a contact that has PercipientiTesta rows, then one of that contact's headers,
' and either open it for correction or delete it along with its linked rows. Committing a choice
' in DataCombo3 sets C_Contatto and fills DataCombo1 through CaricaPercipienti. Committing a
' choice in DataCombo1 sets the shared Id_percipienti. Command1 needs both values, and Command2
' needs only Id_percipienti; when a value is missing, focus goes back to the combo that supplies
' it. Entering either combo clears the id it feeds, so an old selection cannot reach the buttons
' once the user starts choosing again.
Option Strict Off
Option Explicit On
Imports ADODB

Friend Class Correzione_Percipenti
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Id of the contact chosen in DataCombo3. It is concatenated directly into the SQL built in
	''' CaricaPercipienti, and it is reset to 0 whenever DataCombo3 gains focus.
	''' </summary>
	Dim C_Contatto As Double
	
	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
		' Clears the header id on entry, so the buttons refuse to act until a row is committed
		' again; the Select call highlights the text so typing replaces it.
		Id_percipienti = 0
		DataCombo1.Select(0, Len(DataCombo1.Text))
	End Sub
	
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
		If DataCombo3.SelectedValue Is Nothing Then Exit Sub
		' SelectedValue comes from the idcontatto column passed to CaricaCB on Load; with Option
		' Strict off it is converted to Double on assignment.
		C_Contatto = DataCombo3.SelectedValue
		' Rewrites the text with the committed item's display text, so what is shown matches the
		' stored id.
		DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
		If IsNt(C_Contatto) Then Exit Sub
		CaricaPercipienti()
		DataCombo1.Focus()
	End Sub
	
	
	Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
		' Resets both ids and both texts, so the contact and header choices start over each time
		' the user returns to this combo.
		C_Contatto = 0
		Id_percipienti = 0
		DataCombo3.Text = ""
		DataCombo1.Text = ""
		DataCombo3.Select(0, Len(DataCombo3.Text))
	End Sub
	
	Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' 13 and 9 are the Enter and Tab characters; either one confirms the contact and reloads
		' the header list.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNt(C_Contatto) = True Then
				DataCombo3.Focus()
				Exit Sub
			End If
			CaricaPercipienti()
			DataCombo1.Focus()
		End If
	End Sub
	
	
	''' <summary>
	''' Fills DataCombo1 with the chosen contact's PercipientiTesta rows. It first opens rrcd0 on
	''' the distinct idprogetto values of that contact's detail rows, then builds the main query;
	''' whether rrcd0 returns any row decides whether a Datareport condition is added.
	''' </summary>
	Private Sub CaricaPercipienti()
        If IsNt(C_Contatto) Then
            DataCombo3.Focus()
        Else
            TblOutput = "SELECT "
            TblOutput = TblOutput & " Percipientidettaglio.idprogetto "
            TblOutput = TblOutput & " FROM Contatti "
            TblOutput = TblOutput & " INNER JOIN "
            TblOutput = TblOutput & " PercipientiTesta ON Contatti.IdContatto = PercipientiTesta.IDContatto "
            TblOutput = TblOutput & " INNER JOIN "
            TblOutput = TblOutput & " Percipientidettaglio on Percipientidettaglio.idPercipienti =PercipientiTesta.idPercipienti "
            ' The group by yields one row per project, so rrcd0 holds as many rows as the contact
            ' has distinct idprogetto values in Percipientidettaglio.
            TblOutput = TblOutput & " WHERE (((PercipientiTesta.IDContatto)=" & C_Contatto & ")) "
            TblOutput = TblOutput & " group by "
            TblOutput = TblOutput & " Percipientidettaglio.idprogetto"
            rrcd0.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            ' The busy cursor covers building the query and loading the combo; it is restored
            ' after CaricaCB returns.
            Cursor = System.Windows.Forms.Cursors.AppStarting
            sql = "SELECT "
            sql = sql & ControlChars.CrLf & " PercipientiTesta.idPercipienti, "
            sql = sql & ControlChars.CrLf & " Contatti.NomeSocietà, "
            sql = sql & ControlChars.CrLf & " PercipientiTesta.IDContatto, "
            sql = sql & ControlChars.CrLf & " PercipientiTesta.datapercipienti, "
            sql = sql & ControlChars.CrLf & " PercipientiTesta.DataPagamento, "
            sql = sql & ControlChars.CrLf & " PercipientiTesta.Datareport "
            sql = sql & ControlChars.CrLf & " FROM Contatti INNER JOIN "
            sql = sql & ControlChars.CrLf & " PercipientiTesta ON Contatti.IdContatto = PercipientiTesta.IDContatto "
            sql = sql & ControlChars.CrLf & " WHERE (((PercipientiTesta.IDContatto)=" & C_Contatto & ")) "
            sql = sql & ControlChars.CrLf & " and "
            ' The value from DataStartElaborazione() is pasted into the SQL text as is, so it must
            ' already be in a form the database accepts in a comparison.
            sql = sql & ControlChars.CrLf & " PercipientiTesta.datapercipienti > " & DataStartElaborazione()
            sql = sql & ControlChars.CrLf & " and "
            sql = sql & ControlChars.CrLf & " (PercipientiTesta.accontipagamenti=0  or PercipientiTesta.accontipagamenti is null)"
            ' With no project rows, only the contact, date and accontipagamenti filters apply.
            ' Each project row appends the same conditions again: a contact with three projects
            ' gets "datapercipienti > start and Datareport > start" three times, which filters the
            ' same as once. The net effect is that headers with an earlier or null Datareport are
            ' left out whenever at least one project exists.
            If rrcd0.EOF Then
            Else
                While rrcd0.EOF = False
                    C_progetto_2 = rrcd0.Fields("idprogetto").value
                    sql = sql & ControlChars.CrLf & " and "
                    sql = sql & ControlChars.CrLf & " PercipientiTesta.datapercipienti > " & DataStartElaborazione()
                    sql = sql & ControlChars.CrLf & " and "
                    sql = sql & ControlChars.CrLf & " PercipientiTesta.Datareport > " & DataStartElaborazione()
                    rrcd0.MoveNext()
                End While
            End If
            ' rrcd0 is closed before the list is loaded, so the recordset is free for the next
            ' call.
            rrcd0.Close()
            sql = sql & ControlChars.CrLf & " order by "
            sql = sql & ControlChars.CrLf & " Percipientitesta.datapercipienti "
            ' Passes datapercipienti and idPercipienti as the column names;
            ' DataCombo1_SelectionChangeCommitted reads SelectedValue as the header id.
            CaricaValoriControlli.CaricaCB(DataCombo1, sql, "datapercipienti", "idPercipienti")
            Cursor = System.Windows.Forms.Cursors.Default
        End If
	End Sub
	
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
		If DataCombo1.SelectedValue Is Nothing Then Exit Sub
		' Stores the committed header id in the shared Id_percipienti, which both buttons check
		' and Command2 uses as the key of its deletes.
		Id_percipienti = DataCombo1.SelectedValue
		DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
		Command1.Focus()
	End Sub
	
	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Keys are ignored until a contact is committed; Tab keeps focus here, and Enter moves to
		' Command1.
		If IsNt(C_Contatto) = True Then Exit Sub
		If KeyAscii = 9 Then
			DataCombo1.Focus()
		ElseIf KeyAscii = 13 Then 
			Command1.Focus()
			Exit Sub
		End If
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' Checks the contact first and the header second, focusing the first one that is missing.
		If IsNt(C_Contatto) = True Then
			DataCombo3.Focus()
			Exit Sub
		End If
		
		If IsNt(Id_percipienti) Then
			DataCombo1.Focus()
			Exit Sub
		End If
		' Tabella_Percipienti is set before the correction form is loaded.
		Tabella_Percipienti = "Percipientidettaglio"
		TreatForms.LoadForm("PercipientiCorrezione", True)
		' Hide rather than Close, so FormClosed and Back_Form do not run and the form keeps its
		' selections.
		Me.Hide()
	End Sub
	
	Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click
		Me.Close()
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		If IsNt(Id_percipienti) = True Then
			DataCombo1.Focus()
			Exit Sub
		End If
		' AB_Cancella gates deletion before the confirmation prompt is shown.
		If AB_Cancella = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		If MsgBox(S_SicuroCancella, vbQuestion + vbYesNo) = MsgBoxResult.Yes Then
			' This first read supplies the transaction number and site for the checks below; if no
			' row matches, N_transizione and Id_sede keep whatever values they held before.
			TblInput = "Select * from Percipientitesta where idPercipienti= " & Id_percipienti
			rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
			If rrcd1.EOF = False Then
				N_transizione = rrcd1.Fields("NumeroTransazione").value
				Id_sede = rrcd1.Fields("idsedelocale").value
			End If
			rrcd1.Close()
			' Three refusals, each showing S_WarnDatiProtetti. A site 1 record can be deleted only
			' from site 1. A record whose site passes F_Coordinamento can be deleted only from
			' that same site or from site 1. Example: a record at site 5 with F_Coordinamento(5)
			' true is refused from site 3 and allowed from site 1.
			If Id_sede = 1 And Id_sede <> Id_SedeGlobale Then
				MsgBox(S_WarnDatiProtetti)
				Exit Sub
			End If
			If (Not F_Coordinamento(Id_SedeGlobale)) And F_Coordinamento(Id_sede) And (Id_SedeGlobale <> 1) Then
				MsgBox(S_WarnDatiProtetti)
				Exit Sub
			End If
			If F_Coordinamento(Id_sede) And (Not Id_sede = Id_SedeGlobale) And (Id_SedeGlobale <> 1) Then
				MsgBox(S_WarnDatiProtetti)
				Exit Sub
			End If
			' Reopens the header, rereads its transaction and site, and deletes the row through
			' the recordset.
			TblInput = "Select * from Percipientitesta where idPercipienti= " & Id_percipienti
			rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
			If rrcd1.EOF = False Then
				rrcd1.MoveFirst()
				N_transizione = rrcd1.Fields("NumeroTransazione").value
				Id_sede = rrcd1.Fields("idsedelocale").value
				rrcd1.Delete(AffectEnum.adAffectCurrent)
			End If
			rrcd1.Close()
			' Detail rows are deleted by header id whether or not a transaction number exists.
			TblInput = "delete from Percipientidettaglio where idPercipienti = " & Id_percipienti
			EseguiSqlComm(TblInput)
			
			' The transaction-wide cleanup runs only when both the transaction number and the site
			' are set.
			If IsNt(N_transizione) = False And IsNt(Id_sede) = False Then
				TblInput = "delete from partitadoppia where NumeroTransazione = " & N_transizione
				TblInput = TblInput & " and idsede = " & Id_sede
				EseguiSqlComm(TblInput)
				
				TblInput = "delete from partitadoppiacofinanziatori where NumeroTransazione = " & N_transizione
				TblInput = TblInput & " and idsede = " & Id_sede
				EseguiSqlComm(TblInput)
				
				' Payments and receipts whose idtransazione no longer matches any partitadoppia
				' row are reset to zero amount, transaction and site. Rows already at
				' idtransazione 0 also satisfy the not exists and are set to the same zeros again.
				sql = "update  fornitoripagamenti set importopagato = 0, idtransazione = 0, idsede = 0 "
				sql = sql & ControlChars.CrLf & " where not exists( select * from partitadoppia where partitadoppia.idtransazione = fornitoripagamenti.idtransazione and fornitoripagamenti.idtransazione>0)"
				EseguiSqlComm(sql)
				sql = "update  clientiincassi set importopagato = 0, idtransazione = 0, idsede = 0 "
				sql = sql & ControlChars.CrLf & " where not exists( select * from partitadoppia where partitadoppia.idtransazione = clientiincassi.idtransazione and clientiincassi.idtransazione > 0)"
				EseguiSqlComm(sql)
				
				' Removes every other header with this transaction and site, then the detail and
				' percipientiirpef rows left without a header, so records tied to the same
				' transaction disappear together.
				TblInput = "delete from percipientitesta where NumeroTransazione = " & N_transizione
				TblInput = TblInput & " and idsedelocale = " & Id_sede
				EseguiSqlComm(TblInput)
				TblInput = "delete from percipientidettaglio where not exists"
				TblInput = TblInput & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientidettaglio.idpercipienti)"
				EseguiSqlComm(TblInput)
				TblInput = "delete from percipientiirpef where NumeroTransazione = " & N_transizione
				TblInput = TblInput & " and idsede = " & Id_sede
				EseguiSqlComm(TblInput)
				TblInput = "delete from percipientiirpef where not exists"
				TblInput = TblInput & " (select idpercipienti from percipientitesta where percipientitesta.idpercipienti = percipientiirpef.idpercipienti)"
				EseguiSqlComm(TblInput)
				AggiornaScadCanc()
			End If
			With rrcd1
				sql = "Select * from PercipientiTestaPagamento where idPercipienti = " & Id_percipienti
				' Sede_Passaggio starts as the header's site in case no payment row is found.
				Sede_Passaggio = Id_sede
				.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
				If .EOF = False Then
					N_transizione = .Fields("numerotransazione").value
					Sede_Passaggio = .Fields("idsede").value
				End If
				.Close()
				' This uses the payment's transaction number and site. If no payment row exists,
				' N_transizione and the site still hold the invoice's values and the delete
				' repeats the earlier one.
				TblInput = "delete from partitadoppia where NumeroTransazione = " & N_transizione
				TblInput = TblInput & " and idsede = " & Sede_Passaggio
				EseguiSqlComm(TblInput)
				' Payment rows, and any header still present, are deleted by id last, after the
				' payment's transaction number has been read.
				TblInput = "delete from PercipientiTestaPagamento where idPercipienti = " & Id_percipienti
				EseguiSqlComm(TblInput)
				TblInput = "delete from PercipientiTesta where idPercipienti = " & Id_percipienti
				EseguiSqlComm(TblInput)
			End With
            ' Focus returns to the contact combo, whose Enter handler clears both ids.
            DataCombo3.Focus()
            Close_rrcd()
		End If
	End Sub
	
	Private Sub Correzione_Percipienti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormCorrezione_Percipenti()
		' Clears shared ids that may still hold values from an earlier use of the form.
		Id_percipienti = 0
		N_transizione = 0
		Sede_Passaggio = 0
		sql = "SELECT contatti.IdContatto,  NomeSocietà, IdTipoAnagrafica "
		sql = sql & vbCrLf & "From contatti inner join Percipientitesta on contatti.idcontatto = Percipientitesta.idcontatto " & "  " & "group by contatti.IdContatto,  NomeSocietà, IdTipoAnagrafica ORDER BY NomeSocietà"
		' This is the query that gets loaded: one row per contact with at least one
		' PercipientiTesta row, excluding IdTipoAnagrafica 7, sorted by name.
		sql = "SELECT contatti.IdContatto,  NomeSocietà, IdTipoAnagrafica From contatti inner join Percipientitesta on contatti.idcontatto = Percipientitesta.idcontatto Where not IdTipoAnagrafica = 7  group by contatti.IdContatto,  NomeSocietà, IdTipoAnagrafica ORDER BY NomeSocietà"
		
		CaricaValoriControlli.CaricaCB(DataCombo3, sql, "nomesocietà", "idcontatto")
        ' On Error Resume Next
        If IsNt(C_Contatto) Then C_Contatto = 0
		' C_Contatto starts at 0 on a new form instance, so the text shows whatever CaricaValore
		' returns for that id.
		DataCombo3.Text = CaricaValore("contatti", "NomeSocietà", "IdContatto", C_Contatto)
		
	End Sub
	
	Private Sub Correzione_Percipienti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' Back_Form runs when the form is closed, not when Command1 hides it.
		Back_Form()
	End Sub
    ''' <summary>
    ''' Sets the button and label captions from Id_LinguaClient; any code other than EN, ES, PO and
    ''' FR gets the Italian captions.
    ''' </summary>
    Private Sub TraduciFormCorrezione_Percipenti()
        ' On Error Resume Next
        ' Select Case
        Select Case Id_LinguaClient
            Case "EN"
                Command1.Text = "Edit"
                Command2.Text = "Delete"
                Label1.Text = "Collaborator"
                Label2.Text = "Inv. Date"
                Label36.Text = "Edit Withholded not Paid"
            Case "ES"
                Command1.Text = "Enmendar"
                Command2.Text = "Borrar"
                Label1.Text = "Colaborador"
                Label2.Text = "Fecha Fact."
                Label36.Text = "Enmendar perceptor no pagado"
            Case "PO"
                Command1.Text = "Correção"
                Command2.Text = "Cancelamento"
                Label1.Text = "Colaborador"
                Label2.Text = "Data Fatura"
                Label36.Text = "Correção percipient não pago"
            Case "FR"
                Command1.Text = "Correction"
                Command2.Text = "Effacer"
                Label1.Text = "Collaborateur"
                Label2.Text = "Date F."
                Label36.Text = "Correction Percepteurs pas payé"
            Case Else
                Command1.Text = "Correzione"
                Command2.Text = "Cancellazione"
                Label1.Text = "Collaboratore"
                Label2.Text = "Data Fattura"
                Label36.Text = "Correzione Percipienti non Pagati"
        End Select
    End Sub
End Class
