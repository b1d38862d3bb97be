' Imports an electronic invoice that is held in a per-machine FE_Temp table: the form checks
' dates, lets the user pick a contact, and posts the staged rows. The contact handlers (Enter,
' KeyUp, KeyPress, SelectionChangeCommitted) set C_Contatto, show the contact's details and look
' in Partitadoppia for an invoice with the same contact, date and number. Command8_Click runs
' every check again, stamps project and site data onto the staged rows, and checks for duplicates
' once more. It then saves the contact, the registration, the invoice and any payment, recreates
' the per-machine work tables and resets the form. The globals C_Contatto, C_ProgettoR, C_SedeComp
' and C_SedeAmm, and the shared recordset rrcd1, carry state between these handlers.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Public Class ImportaFE
	Inherits Form

	
	''' <summary>
	''' Enter (13) or Tab (9) confirms the report date; marking the key as handled stops the control
	''' from processing it any further.
	''' </summary>
	Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Appoggio As String
		Dim Errore As Boolean
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Appoggio = Data_report.Text
			
			' Formatta_data works on the copy in Appoggio and reports back through Errore by
			' reference. The text box is overwritten and the date is validated only when Errore
			' comes back True.
			Formatta_data(Appoggio, Errore)
			If Errore = False Then
				Data_report.Focus()
			Else
				Data_report.Text = Appoggio
				' If ControllaDate rejects the transaction/report date pair for the project and
				' the global site, focus returns to the transaction date and the jump to FineMenu
				' skips moving on to the contact combo.
				If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoR, Identificasede.Id_SedeGlobale) = False Then
					MsgBox(S_WrongDate, MsgBoxStyle.Critical)
					Data.Focus()
					GoTo FineMenu
				End If
				' A report date outside the project's validity only raises a warning; focus still
				' moves on to DcContatti.
				If DataValiditaProgetto(CDate(Data_report.Text), C_ProgettoR) = False Then
					MsgBox(S_NonElDate, MsgBoxStyle.Critical)
				End If
				DcContatti.Focus()
			End If
		End If

FineMenu: 
	End Sub

    Private Sub DcContatti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcContatti.KeyUp
		' Shift is a Boolean here, so comparing it with 0 makes F8, F9 and F3 act only when Shift
		' is not held.
		If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = 0 Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " IdContatto, "
			sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
			sql = sql & vbCrLf & " FROM contatti "
			sql = sql & vbCrLf & " where "
			' The F8 filter matches the typed text anywhere in the company name, in the badge, or
			' in their concatenation, which is the same expression used as the display column. The
			' text passes through Controlla_Likestringa before it is placed in the pattern.
			sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DcContatti.Text) & "%' "
			sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DcContatti.Text) & "%' "
			sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DcContatti.Text) & "%' "
			sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
			CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
			' If looking up the current contact's name fails, no error is raised. The new list
			' stays loaded and the combo text keeps its previous value.
			On Error Resume Next
			DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
		End If

		' F9 lists only contacts whose anagrafica type links to an account with IdMastro = 2.
		' EXISTS is used so that each contact appears once, however many joined rows match.
		If eventArgs.KeyCode = Keys.F9 And eventArgs.Shift = 0 Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " IdContatto, "
			sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
			sql = sql & vbCrLf & " FROM contatti "
			sql = sql & vbCrLf & " Where "
			sql = sql & vbCrLf & " Exists ( SELECT  C.IdContatto FROM    contatti C "
			sql = sql & vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
			sql = sql & vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto"
			sql = sql & vbCrLf & "       WHERE (CO.IdMastro = 2)"
			sql = sql & vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))"
			sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
			CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
			On Error Resume Next
			DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
		End If

		' F3 clears the current contact, sets Ripeti and opens the "anagrafica" form while hiding
		' this one.
		If eventArgs.KeyCode = Keys.F3 And eventArgs.Shift = 0 Then
            Ripeti = True
			C_Contatto = 0
			LoadForm("anagrafica", True)
			Me.Hide()
		Else
		End If
    End Sub

    Private Sub DcContatti_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcContatti.SelectionChangeCommitted
        If DcContatti.SelectedValue Is Nothing Then
			Exit Sub
		End If
		On Error Resume Next
		' SelectedValue holds the idcontatto column that CaricaCB2 bound as the value member.
		' Because On Error Resume Next is active, a failure in any later step does not stop the
		' handler.
		C_Contatto = DcContatti.SelectedValue
		DcContatti.Text = DcContatti.GetItemText(DcContatti.SelectedItem)
		VisualizzaAnagrafica()
        With rrcd1
            ' Duplicate check: if any staged row matches a Partitadoppia entry on idcontatto,
            ' datafattura and NumeroFatturaAcquisto, the invoice counts as already posted;
            ' otherwise focus moves to Button2. The match uses the contact stored in the staged
            ' rows, not C_Contatto.
            sql = "SELECT * FROM FE_Temp" & NomePc & " AS F"
            sql = sql & vbCrLf & " where exists"
            sql = sql & vbCrLf & "(Select idcontatto from Partitadoppia"
            sql = sql & vbCrLf & "      Where idcontatto = F.idcontatto"
            sql = sql & vbCrLf & "      And datafattura = F.data"
            sql = sql & vbCrLf & "      And NumeroFatturaAcquisto = F.Numero)"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .Close()
                MsgBox("Fattura già registrata!!!!")
            Else
                .Close()
                Button2.Focus()
            End If
        End With

	End Sub

    Private Sub DcContatti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles DcContatti.Enter
        On Error Resume Next
        ' When no contact is chosen, the handler searches for one by VAT number (C_Codice), then
        ' by tax code, then by company name, and stops at the first lookup that yields a value.
        ' Each search string goes through Apostrofo first.
        If IsNt(C_Contatto) Then
            Stringa = Apostrofo(C_Codice)
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "PartitaIva", Stringa)
        End If
        If IsNt(C_Contatto) Then
            Stringa = Apostrofo(C_CodiceFiscale)
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "Codicefiscale", Stringa)
        End If
        If IsNt(C_Contatto) Then
            Stringa = Apostrofo(C_NomeSocietà)
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "NomeSocietà", Stringa)
        End If
        If Not IsNt(C_Contatto) Then
			DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
		End If
        With DcContatti
            ' Selecting the whole text lets the first keystroke replace it.
            DcContatti.Select(0, Len(DcContatti.Text))
        End With
	End Sub

    Private Sub DcContatti_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcContatti.KeyPress
        ' Enter or Tab runs the same detail display and duplicate check as a committed selection,
        ' without changing C_Contatto.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            On Error Resume Next
            VisualizzaAnagrafica()
            With rrcd1
                sql = "SELECT * FROM FE_Temp" & NomePc & " AS F"
                sql = sql & vbCrLf & " where exists"
                sql = sql & vbCrLf & "(Select idcontatto from Partitadoppia"
                sql = sql & vbCrLf & "      Where idcontatto = F.idcontatto"
                sql = sql & vbCrLf & "      And datafattura = F.data"
                sql = sql & vbCrLf & "      And NumeroFatturaAcquisto = F.Numero)"
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    .Close()
                    MsgBox("Fattura già registrata!!!!")
                    Exit Sub
                Else
                    .Close()
                    Button2.Focus()
                    Exit Sub
                End If
            End With

        End If

    End Sub

    Private Sub CommandClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandClose.Click
		Me.Close()
	End Sub


    ''' <summary>
    ''' Restores the default cursor and calls Back_Form however the close was started, whether by
    ''' CommandClose or by the window itself.
    ''' </summary>
    Private Sub ImportaFE_Closing(sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		Cursor.Current = Cursors.Default
		Back_Form()

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and the first one that fails shows a message and exits. Nothing
    ''' is written to the database until all of them pass.
    ''' </summary>
    Private Sub Command8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command8.Click
        If IsNumeric(C_Valuta) = False Then
            MsgBox(S_SelCurr)
            Exit Sub
        End If

        If IsDate(Data.Text) = False Then
            MsgBox(S_WrongDate)
            Data.Focus()
            Errore = True
            Exit Sub
        End If
        If IsDate(Data_report.Text) = False Then
            MsgBox(S_WrongDate)
            Data_report.Focus()
            Errore = True
            Exit Sub
        End If
        If IsDate(Data_report.Text) = False Then
            MsgBox(S_WrongDate)
            Data_report.Focus()
            Errore = True
            Exit Sub
        End If

        If IsNt(C_ProgettoR) Then
            MsgBox(S_MancaProgetto)
            Errore = True
            Exit Sub
        End If

        If IsNt(C_SedeComp) Then
            MsgBox(S_MancaSede)
            DCProgetti.Focus()
            Errore = True
            Exit Sub
        End If
        If IsNt(C_SedeAmm) Then
            MsgBox(S_MancaSede)
            ComboSedeAmm.Focus()
            Errore = True
            Exit Sub
        End If

        ' A payment date makes a payment account mandatory. If F_UsaContatto reports that this
        ' account uses a contact, a payment contact is required too. The payment date is also
        ' checked with ControllaDate as a one-day range.
        If Not IsNt(DataPag.Text) Then
            If IsNt(C_contoPag) Then
                MsgBox(S_MancaConto)
                DCBItem.Focus()
                Exit Sub
            End If
            If F_UsaContatto(C_contoPag) Then
                If IsNt(C_ContattoPag) Then
                    MsgBox(S_MancaDebitor)
                    DcConto.Focus()
                    Exit Sub
                End If
            End If

            If ControllaDate(CDate(DataPag.Text), CDate(DataPag.Text), C_ProgettoR, C_SedeComp) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                DataPag.Focus()
                Exit Sub
            End If
        End If

        ' The date pair is checked twice: once for the project with the competence site, and once
        ' with project 0 for the global site.
        If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoR, C_SedeComp) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), 0, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Exit Sub
        End If
        With rrcd1
            ' Any row with a nonzero taxable amount whose idConto is NULL, zero or negative blocks
            ' posting, so nothing is written until every amount line has an account.
            sql = "SELECT * FROM FE_Temp" & NomePc & " where (idConto Is NULL Or Not idConto > 0) And (ImponibileImporto <>0 ) And Not ImponibileImporto Is NULL"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .Close()
                MsgBox(S_MancaConto)
                Exit Sub
            End If
            .Close()
        End With

        With rrcd1
            ' Header data is written only to the staged row with id 1: project, sites, transaction
            ' and report dates, contact, currency and payment.
            sql = "SELECT * FROM FE_Temp" & NomePc & " where id = 1 order by ID"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .Fields("IdProgettorendiconto").Value = C_ProgettoR
                .Fields("IdSedeComp").Value = C_SedeComp
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("DataTransazione").Value = Data.Text
                .Fields("DataReport").Value = Data_report.Text
                .Fields("IdContatto").Value = C_Contatto
                .Fields("IdValuta").Value = C_Valuta
                .Fields("IdPagamento").Value = C_Pagamento
                .Update()
            End If
            .Close()
        End With

        With rrcd1
            ' Only rows whose taxable amount plus tax is nonzero get the project and sites. A NULL
            ' in either column makes the sum NULL, so a row with ImponibileImporto 100 and Imposta
            ' NULL is skipped.
            sql = "SELECT * FROM FE_Temp" & NomePc & " where (ImponibileImporto+Imposta <> 0) and not (ImponibileImporto+Imposta IS NULL) order by ID"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            While Not .EOF
                .Fields("IdProgettorendiconto").Value = C_ProgettoR
                .Fields("IdSedeComp").Value = C_SedeComp
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Update()

                .MoveNext()
            End While
            .Close()
        End With
        With rrcd1
            ' The duplicate check runs again after row 1 has received IdContatto = C_Contatto, so
            ' that row is now checked against the contact actually chosen.
            sql = "SELECT * FROM FE_Temp" & NomePc & " AS F"
            sql = sql & vbCrLf & " where exists"
            sql = sql & vbCrLf & "(Select idcontatto from Partitadoppia"
            sql = sql & vbCrLf & "      Where idcontatto = F.idcontatto"
            sql = sql & vbCrLf & "      And datafattura = F.data"
            sql = sql & vbCrLf & "      And NumeroFatturaAcquisto = F.Numero)"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .Close()
                MsgBox("Fattura già registrata!!!!")
                Exit Sub
            Else
                .Close()
            End If
        End With

		' Saving order: contact data, then registration, then invoice, then the optional payment
		' below.
		SalvaAnagrafica()
		LggRegistra()
		SalvaFattura()
		' From here on errors are ignored, so a failed payment posting, or a DROP of a table that
		' does not exist, does not stop the reset.
		On Error Resume Next
        ' The payment is posted only when both a payment date and an account are present, plus a
        ' payment contact if the account uses one.
        If Not IsNt(DataPag.Text) And Not IsNt(C_contoPag) Then
            If F_UsaContatto(C_contoPag) Then
                If Not IsNt(C_ContattoPag) Then
                    LggRegistraPag()
                End If
            Else
                LggRegistraPag()
            End If
        End If
        RidimensionaRipartisci()
        ' Both per-machine work tables are dropped and recreated empty, so their identity ids
        ' start again at 1. FatturaEl rows hold up to 4000 characters of text, while RIFatturaEl
        ' uses nvarchar(MAX).
        sql = "DROP TABLE FatturaEl_" & NomePc
        cn.Execute(sql)
        sql = "CREATE TABLE FatturaEl_" & NomePc & "("
        sql = sql & vbCrLf & "  id int Not NULL Identity(1,1)"
        sql = sql & vbCrLf & ",  Testo nvarchar (4000)  NULL "
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        On Error Resume Next
        sql = "DROP TABLE RIFatturaEl_" & NomePc
        cn.Execute(sql)

        sql = "CREATE TABLE RIFatturaEl_" & NomePc & "("
        sql = sql & vbCrLf & "  id int NOT NULL Identity(1,1)"
        sql = sql & vbCrLf & ",  Testo nvarchar (MAX)  NULL "
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)
        ' Clears the invoice fields and the globals ready for the next import; TFatt is reset with
        ' a comma decimal separator.
        Data_report.Text = ""
		DataDoc.Text = ""
		TFatt.Text = "0,00"
		C_Contatto = 0
		C_Valuta = 0
		C_Pagamento = 0
		C_Tipo_Contatto = 0
		' InitFE and the Ridimensiona calls rebuild the header, detail, footer and XML areas, and
		' AzzeraAnagrafica clears the contact details.
		InitFE()
		RidimensionaIntestazione()
		RidimensionaDettaglio()
		RidimensionaPiede()
		RidimensionaXML()
		AzzeraAnagrafica()
		
	End Sub
End Class
