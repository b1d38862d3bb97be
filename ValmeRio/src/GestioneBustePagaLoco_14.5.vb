' Runs the keyboard-driven entry of a pay slip on a Windows form. Each field's Enter handler
' selects its text, and each Enter-key handler checks or formats the value and moves focus on:
' contact, slip date, report date and project; then currency, deposit amount and the tax fields;
' and loan, advances and the save button. Combo selections store ids in shared variables such as
' C_Contatto, C_Valuta, C_SedeAmm and C_SedeCompetenza, which the save handler checks before it
' calls Registra. After a successful save the slip is printed through
' StampeBilanci1_14.CreaStampaBusta and the form is cleared with Azzera.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class GestioneBustePagaLoco_14
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
#End Region
	''' <summary>
	''' On entering the administrative-site field, an unset C_SedeAmm falls back to Id_SedeGlobale
	''' before the city name is looked up, so the lookup always gets an id.
	''' </summary>
	Private Sub DCSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSedeAmm.Enter
		If IsNt(C_SedeAmm) Then
			C_SedeAmm = Id_SedeGlobale
		End If
		If UsaSedeAmm() Then
			' The city name is read from elencosedi only when UsaSedeAmm is true; otherwise the
			' text already in the box stays.
			DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
		End If
		With DCSedeAmm
			.Select(0, Len(DCSedeAmm.Text))
		End With
	End Sub
	''' <summary>
	''' Enter (code 13) is swallowed so the control makes no default keystroke. It confirms the site
	''' only when C_SedeAmm is set, and only then unlocks DCBItem and moves focus to it.
	''' </summary>
	Private Sub DCSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSedeAmm.KeyPress
		If Asc(e.KeyChar) = 13 Then
			e.Handled = True
			If Not IsNt(C_SedeAmm) Then
				DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
				DCBItem.Enabled = True
				DCBItem.Focus()
			End If
		End If
	End Sub
	Private Sub Loan_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Loan.Enter
		With Loan
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' On Enter, numeric text goes through ControllaVirgola and is then shown with two decimals in
	''' the current culture. Any non-numeric text, including blank, becomes a formatted zero, so the
	''' field never keeps an invalid amount.
	''' </summary>
	Private Sub Loan_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Loan.KeyPress
		Dim KeyCode As Short = Asc(eventArgs.KeyChar)
		If KeyCode = 13 Then
			eventArgs.Handled = True
			If IsNumeric(Loan.Text) Then
				ImportoConVirgola = Loan.Text
				ControllaVirgola(ImportoConVirgola)
				Loan.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Loan.Text = FormatNumber(0, 2)
			End If
			Acconti.Focus()
		End If
	End Sub
	''' <summary>
	''' Each time focus enters, the field is recomputed and anything typed there before is
	''' overwritten.
	''' </summary>
	Private Sub Acconti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Acconti.Enter
		Me.Acconti.Text = "0,00"
		' Blank loan or advance fields are filled with zero first, so the CDbl calls below get
		' numeric text instead of an empty string.
		If IsNt(Me.Loan.Text) Then Me.Loan.Text = "0,00"
		If IsNt(Me.Advance.Text) Then Me.Advance.Text = "0,00"
		If Not IsNt(Me.EmolumentoNetto.Text) Then
			' Net pay minus advance minus loan. For example 1500 - 200 - 100 gives 1200. CStr
			' leaves the result unformatted until Enter is pressed in this field.
			Acconti.Text = CStr(CDbl(Me.EmolumentoNetto.Text) + 0 - (CDbl(Me.Advance.Text) + 0) - (CDbl(Me.Loan.Text) + 0))
		Else
			Acconti.Text = "0,00"
		End If
		With Acconti
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Acconti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Acconti.KeyPress
		Dim KeyCode As Short = Asc(eventArgs.KeyChar)
		If KeyCode = 13 Then
			eventArgs.Handled = True
			' Same normalisation as the loan field. Enter then sends focus straight to the save
			' button.
			If IsNumeric(Acconti.Text) Then
				ImportoConVirgola = Acconti.Text
				ControllaVirgola(ImportoConVirgola)
				Acconti.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Acconti.Text = FormatNumber(0, 2)
			End If
			Command2.Focus()
		End If
	End Sub
	''' <summary>
	''' Combo1 can't be used before a contact is chosen. With C_Contatto still 0, focus goes back to
	''' the contact list.
	''' </summary>
	Private Sub Combo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.Enter
		If C_Contatto = 0 Then
			DcContatti.Focus()
		End If
	End Sub
    ''' <summary>
    ''' Once a contact exists, leaving Combo1 jumps to the slip date.
    ''' </summary>
    Private Sub Combo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.Leave
        If C_Contatto > 0 Then
            Databusta.Focus()
        End If
    End Sub

	''' <summary>
	''' Save handler. Checks run in a fixed order, and the first failing one moves focus to the
	''' offending control and exits without saving.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		' Errore_Dati is cleared here and set again by the first few failing checks. The later
		' checks exit without setting it.
		Errore_Dati = False
        Dim Nr_Configtore As Double
		If Not IsDate(DataReport.Text) Or IsNt(DataReport.Text) Then
			MsgBox(S_WrongDate)
			DataReport.Focus()
			Errore_Dati = True
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		If Not IsDate(Databusta.Text) Or IsNt(Databusta.Text) Then
			MsgBox(S_WrongDate)
			Databusta.Focus()
			Errore_Dati = True
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
        If IsNt(Cd_Progetto) Then
            DCProgetto.Focus()
            Errore_Dati = True
            Exit Sub
        End If
        If IsNt(Cd_conto) Then
            MsgBox(S_MancaConto)
            DCBItem.Enabled = True
            DCBItem.Focus()
            Errore_Dati = True
            Exit Sub
        Else
            ' The account's linked project must match the chosen project. No comparison is made
            ' when the result is unset or equals 10000001. For example, an account linked to
            ' project 10000005 while Cd_Progetto is 10000007 is rejected.
            Nr_Configtore = Funzioni_base.Progetto_Collegato(Cd_conto)
            If Not IsNt(Nr_Configtore) And Not Nr_Configtore = 10000001 Then
                If Not Nr_Configtore = Cd_Progetto Then
                    MsgBox(S_MancaConto)
                    DCBItem.Enabled = True
                    DCBItem.Focus()
                    Errore_Dati = True
                    Exit Sub
                End If
            End If
        End If
        ' A non-blank advances amount needs C_contoCp, so focus is sent to DcBanca until it is
        ' chosen.
        If Not IsNt(Acconti.Text) And IsNt(C_contoCp) Then
			DcBanca.Focus()
			Errore_Dati = True
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		If IsNt(C_Valuta) Then
			DcValuta.Focus()
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		If IsNt(Eurodepositi.Text) Or Not IsNumeric(Eurodepositi.Text) Then
			Eurodepositi.Focus()
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
        If IsNt(C_Contatto) Then
			DcContatti.Focus()
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
        If IsNt(Cd_Progetto) Then
            DCProgetto.Focus()
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If IsNt(C_SedeCompetenza) Then
            DCSede.Focus()
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If


        If IsNt(Cd_conto) Then
			DCBItem.Enabled = True
			DCBItem.Focus()
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		If IsNt(CampoDes.Text) Then
			CampoDes.Focus()
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If

		' A report date outside the project's validity only warns. Saving still goes on.
		If Not DataValiditaProgetto(CDate(DataReport.Text), Cd_Progetto) Then
			MsgBox(S_NonElDate, MsgBoxStyle.Critical)
		End If
		' The slip date is checked against the project as both start and end of the range. Failing
		' this check stops the save.
		If Not ControllaDate(CDate(Databusta.Text), CDate(Databusta.Text), Cd_Progetto, 0) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Databusta.Focus()
			Exit Sub
		End If
		' The contact's account is read again just before saving, so C_Conto matches the contact
		' currently chosen.
		If Not IsNt(C_Contatto) Then
			Variabile_passaggio = C_Contatto
			C_Conto = IdContoRiLeggi(Variabile_passaggio)
		End If
		' Both flags are cleared right before Registra and checked after it returns. Either one
		' ends the handler before the confirmation and print steps.
		Errore = False
		Errore_Dati = False
		Registra()
		' NrPr is cleared and the cursor reset whether or not Registra reported an error.
		NrPr.Text = ""
		Cursor = System.Windows.Forms.Cursors.Default
		If Errore Then Exit Sub
		If Errore_Dati Then Exit Sub
		MsgBox(S_RegistraOk)
		Cursor = System.Windows.Forms.Cursors.AppStarting
		' Prints the slip just saved, using Id_Busta converted with CInt.
		StampeBilanci1_14.CreaStampaBusta(CInt(Id_Busta))
		Cursor = System.Windows.Forms.Cursors.Default

		' After printing, the form is cleared and focus returns to the contact list, ready for the
		' next slip.
		Azzera()
		DcContatti.Enabled = True
		DcContatti.Focus()
		DcContatti.Text = ""
		DCProgetto.Text = ""
		Close_rrcd()
	End Sub
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Cursor = System.Windows.Forms.Cursors.AppStarting
		' Opens the receipt report stored in the database at Percorso_db.
		AccessReport(Percorso_db, "dbo_StampaRicevutaBusta", 2)
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		' Close_rrcd runs before the form closes.
		Close_rrcd()
		Me.Close()
	End Sub
	Private Sub Databusta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Databusta.Enter
		' Any error raised while selecting the text is ignored.
		On Error Resume Next
        With Databusta
            .Select(0, Len(.Text))
        End With
	End Sub
	''' <summary>
	''' Enter on the slip date requires a contact first. Formatta_data then rewrites the text in
	''' place and reports validity through ChkData.
	''' </summary>
	Private Sub Databusta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Databusta.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ChkData As Boolean

		If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(C_Contatto) Then
                Risposta = MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
                DcContatti.Focus()
                Exit Sub
            End If
            Dim data As String
            data = Databusta.Text
            Formatta_data(data, ChkData)
            If ChkData = False Then
                With Databusta
                    .Select(0, Len(.Text))
                End With
                Databusta.Focus()
                Exit Sub
            Else
                Databusta.Text = data
            End If

            ' The date must pass DataDefinitivaLeggi. Only then is the entry frame shown and
            ' prepared.
            If DataDefinitivaLeggi(CDate(Databusta.Text)) = False Then
                MsgBox(S_WrongDate)
                Databusta.Focus()
                Exit Sub
            Else
                Frame2.Visible = True
                Prepara_inserimento()
                DataReport.Enabled = True
                DataReport.Focus()
            End If
            Combo1.Enabled = True
            Databusta.Enabled = True
            ' Of these two focus calls the last one wins, so the cursor ends on the report date.
            Databusta.Focus()
            DataReport.Focus()
        End If
	End Sub
    ''' <summary>
    ''' Leaving the slip date always unlocks the report date, even without pressing Enter.
    ''' </summary>
    Private Sub Databusta_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Databusta.Leave
        DataReport.Enabled = True
    End Sub

    ''' <summary>
    ''' A committed contact choice stores its id and badge. It also loads both account ids through
    ''' IdContoRiLeggi and IdContoRiLeggi_1, then opens the entry frame at the slip date.
    ''' </summary>
    Private Sub DcContatti_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcContatti.SelectionChangeCommitted
        If DcContatti.SelectedValue Is Nothing Then Exit Sub
        C_Contatto = CDbl(DcContatti.SelectedValue)
        ' The displayed text is replaced with the item's display text, so later Like checks on
        ' DcContatti.Text use the contact's name.
        DcContatti.Text = DcContatti.GetItemText(DcContatti.SelectedItem)
        If Not IsNt(C_Contatto) Then
            N_Badge = F_Badge(C_Contatto)
            Id_Badge = C_Contatto
            Variabile_passaggio = C_Contatto
            C_Conto = IdContoRiLeggi(Variabile_passaggio)
            c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
            Frame2.Enabled = True
            Databusta.Enabled = True
            Databusta.Focus()
        End If
    End Sub
    Private Sub DcContatti_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcContatti.KeyUp
        ' F3 without Shift opens the anagrafica form with Id_Fornitore reset to 0 and hides this
        ' form, which stays loaded.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Cursor = System.Windows.Forms.Cursors.AppStarting
            Id_Fornitore = 0
            LoadForm("anagrafica", True)
            Me.Hide()
            Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Keyboard counterpart of the committed selection. It also shows Combo1, but the final focus
    ''' call leaves the cursor on the slip date.
    ''' </summary>
    Private Sub DcContatti_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcContatti.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            If Not IsNt(C_Contatto) Then

                N_Badge = F_Badge(C_Contatto)
                Id_Badge = C_Contatto
                Variabile_passaggio = C_Contatto
                C_Conto = IdContoRiLeggi(Variabile_passaggio)
                c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
                Frame2.Enabled = True
                Combo1.Visible = True
                Combo1.Enabled = True
                Combo1.Focus()
                Databusta.Enabled = True
                Databusta.Focus()
            End If
        End If
    End Sub
    Private Sub CampoDes_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles CampoDes.SelectionChangeCommitted
        If CampoDes.SelectedValue Is Nothing Then Exit Sub
        Cd_descrizione = CampoDes.Text
        ' The contact name is appended unless the description already contains it. Characters such
        ' as * ? # [ in the name act as Like pattern symbols.
        If Not Cd_descrizione Like "*" & DcContatti.Text & "*" Then
            Cd_descrizione = Cd_descrizione & " " & DcContatti.Text
        End If
        CampoDes.Text = Cd_descrizione
        ' The description is capped at 60 characters. For example, a 55-character text plus a
        ' space and a 10-character name makes 66 characters, and the last 6 of the name are cut
        ' off.
        If Len(Cd_descrizione) > 60 Then Cd_descrizione = VB.Left(Cd_descrizione, 60)
        CampoDes.Text = Cd_descrizione
        Ref_Nr.Enabled = True
        Ref_Nr.Focus()
    End Sub


    Private Sub CampoDes_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CampoDes.Enter
        With CampoDes
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub CampoDes_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CampoDes.KeyPress
        ' Tab moves on without changing the description. Enter applies the same
        ' append-and-truncate rule, but a blank description leaves focus where it is.
        If Asc(e.KeyChar) = 9 Then
            e.Handled = True
            Ref_Nr.Focus()
        ElseIf Asc(e.KeyChar) = 13 Then
            e.Handled = True
            If IsNt(CampoDes.Text) Then Exit Sub
            Cd_descrizione = CampoDes.Text
            If Not Cd_descrizione Like "*" & DcContatti.Text & "*" Then
                Cd_descrizione = Cd_descrizione & " " & DcContatti.Text
            End If
            If Len(Cd_descrizione) > 60 Then Cd_descrizione = VB.Left(Cd_descrizione, 60)
            CampoDes.Text = VB.Left(Cd_descrizione, 60)
            Ref_Nr.Enabled = True
            Ref_Nr.Focus()
        End If
    End Sub
    Private Sub CampoDes_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CampoDes.Leave
        On Error Resume Next
        ' Leaving the field caps the stored description at 60 characters even if it was never
        ' confirmed, and any error here is ignored.
        If Not Len(Cd_descrizione) = 0 Then Cd_descrizione = VB.Left(Cd_descrizione, 60)
    End Sub
    ''' <summary>
    ''' The currency can't be chosen before a project. Focus is sent back to DCProgetto.
    ''' </summary>
    Private Sub DcValuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcValuta.Enter
        If IsNt(Cd_Progetto) Then
            DCProgetto.Focus()
            Exit Sub
        End If
        If IsNt(C_SedeCompetenza) Then
            C_SedeCompetenza = Id_SedeGlobale
        End If
        ' Only ids strictly above 10000001 take the competence site from the project. That site
        ' also becomes the administrative site when none is set. For example, 10000001 itself
        ' keeps the current site.
        If Cd_Progetto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(Cd_Progetto)
            If IsNt(C_SedeAmm) Then
                C_SedeAmm = C_SedeCompetenza
            End If
        End If
        ' Both site boxes are refreshed from elencosedi so they show the city names for the ids
        ' just resolved.
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        DcValuta.Select(0, Len(DcValuta.Text))
    End Sub
    Private Sub DcValuta_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcValuta.SelectionChangeCommitted
        If DcValuta.SelectedValue Is Nothing Then Exit Sub
        ' A committed currency id unlocks the deposit amount. If IsNt reports it unset, focus
        ' stays on the currency list.
        C_Valuta = CDbl(DcValuta.SelectedValue)
        DcValuta.Text = DcValuta.GetItemText(DcValuta.SelectedItem)
        If Not IsNt(C_Valuta) Then
            Eurodepositi.Enabled = True
            Eurodepositi.Focus()
        Else
            DcValuta.Focus()
        End If
    End Sub

    Private Sub DcValuta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcValuta.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Then
            eventArgs.Handled = True
            If Not IsNt(C_Valuta) Then
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()
            Else
                DcValuta.Focus()
            End If
        End If
    End Sub

    Private Sub DataReport_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReport.KeyPress
        Dim ChkData As Boolean
        Dim data As String
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Tab is swallowed and focus stays on the report date, so this field can be left only with
        ' Enter or the mouse.
        If KeyAscii = 9 Then
            eventArgs.Handled = True
            DataReport.Focus()
        ElseIf KeyAscii = 13 Then
            data = DataReport.Text
            eventArgs.Handled = True
            Formatta_data(data, ChkData)
            If ChkData = False Then
                With DataReport
                    .Select(0, Len(.Text))
                End With
                DataReport.Focus()
                Exit Sub
            Else
                DataReport.Text = data
            End If
            ' As on save, an out-of-range report date only warns, while a failed check of the slip
            ' date (not the report date) blocks moving on.
            If Not DataValiditaProgetto(CDate(DataReport.Text), Cd_Progetto) Then
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)
            End If
            If Not ControllaDate(CDate(Databusta.Text), CDate(Databusta.Text), Cd_Progetto, 0) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Databusta.Focus()
                Exit Sub
            End If


            Frame2.Visible = True
            ' Prepara_inserimento runs again here, after also running on slip-date confirmation,
            ' before focus moves to the project.
            Prepara_inserimento()
            DCProgetto.Focus()
        End If
    End Sub

    Private Sub DataReport_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReport.Enter
        ' A blank report date defaults to the slip date.
        If IsNt(DataReport.Text) Then
            DataReport.Text = Databusta.Text
        End If
        With DataReport
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Eurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter
        With Eurodepositi
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Both Enter and Tab confirm the amount. A non-numeric or blank value keeps focus here
        ' with the text selected.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNumeric(Eurodepositi.Text) Or IsNt(Eurodepositi.Text) Then
                With Eurodepositi
                    .Select(0, Len(.Text))
                End With
                Eurodepositi.Focus()
            Else
                ImportoConVirgola = Eurodepositi.Text
                ControllaVirgola(ImportoConVirgola)
                Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
                ' Totale_busta recalculates the total once the deposit amount is formatted.
                ' C_Personalizza decides whether focus goes to IrpefLorda or to Oneri0.
                Totale_busta()
                If Not C_Personalizza Then
                    IrpefLorda.Focus()
                Else
                    Oneri0.Focus()
                End If
            End If
        End If
    End Sub
    Private Sub GestioneBustePagaLoco_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' Ripeti is cleared before ControlliPersonalizzati runs, so each time it is set the custom
        ' checks run on only one activation.
        If Ripeti Then
            Ripeti = False
            ControlliPersonalizzati()
        End If
    End Sub

End Class
