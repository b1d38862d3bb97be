' Runs a data-entry form for a transfer record. The load handler fills lookup combos for contacts,
' open projects, currencies and offices from the database. It then opens in one of three modes:
' from a project, from an existing transfer id, or as a blank entry. After that, Enter or Tab
' moves focus through date, project, currency, gross amount, net amount and description. The
' chosen currency id is kept in C_Valuta_2 and decides both the focus path and the exchange-rate
' arithmetic, with id 1001 skipping the gross amount. F9 or F10 on the net field computes it from
' a monthly rate table, and closing the form clears the shared transfer identifiers.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class TransferhqLocoIncassoDonorCorr
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' On entry the currency combo text is rebuilt from the valute table using C_Valuta_2 and fully
	''' selected, so typing replaces it.
	''' </summary>
	Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
		DataCombo3.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta_2)
		DataCombo3.Select(0, VB.Len(DataCombo3.Text))
	End Sub

	Private Sub DataCombo3_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
		' Without a selected value C_Valuta_2 keeps its previous currency.
		If DataCombo3.SelectedValue Is Nothing Then Exit Sub
		C_Valuta_2 = DataCombo3.SelectedValue
		DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)

		' For currency 1001 the gross field is skipped; NetTransferred's Enter handler then puts
		' "0,00" into Grossbirr if it is not numeric.
		If C_Valuta_2 = 1001 Then
			NetTransferred.Focus()
		Else
            Grossbirr.Focus()

		End If

	End Sub

	Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
		' Enter (13) or Tab (9) jumps like a committed selection, but it tests the stored
		' C_Valuta_2 and not the text typed in the combo.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If C_Valuta_2 = 1001 Then
				NetTransferred.Focus()
			Else
                Grossbirr.Focus()

			End If
		End If
	End Sub

	Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave

	End Sub

	Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
		Description.Select(0, VB.Len(Description.Text))
	End Sub

	Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Focus leaves the description only when it is not empty according to IsNt.
			If Not IsNt(Description.Text) Then
				DCBanca1.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

	End Sub

	Private Sub TransferhqLocoIncassoDonorCorr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' From here any failing lookup or query is skipped silently and loading goes on with the
		' next statement.
		On Error Resume Next

		' Combo7 shows the account returned by F_AvereIntroitiLocoDonor; it is set again after the
		' currency list is loaded.
		Combo7.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", F_AvereIntroitiLocoDonor)
		' Contacts of type 6 are always listed; type 20 is added only when V_vellalor is set.
		sql = "SELECT  IdContatto, NomeSocietà  + ' ' + Badge as nomesocietà From contatti where idtipoanagrafica = 6 "
		If V_vellalor = True Then
			sql = sql & vbCrLf & " or idtipoanagrafica = 20 "
		End If
		sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

        ' DataCombo2 displays company name plus badge, but its value is idcontatto.
        CaricaValoriControlli.CaricaCB(Me.DataCombo2, sql, "nomesocietà", "idcontatto")

		' Only projects whose chiuso is 0 or null are offered.
		CaricaValoriControlli.CaricaCB(Me.DcProgetto, "SELECT ID,titolobreve, Description, Type, Number From progetti " & _
				" where chiuso=0 or chiuso is null " & _
				" ORDER BY Titolobreve", "TitoloBreve", "id")

		Call Carica_Conti()

		On Error Resume Next

		' The contact combo and its label are shown if any of the three accounts uses a contact or
		' a badge; the first match jumps past the hiding branch.
		If F_UsaContatto(F_AvereIntroitiLocoDonor) Then Me.DataCombo2.Visible = True : Me.DataCombo2.Enabled = True : Me.Label6.Visible = True : GoTo dimmichitesei
		If F_UsaContatto(F_DareIntroitiDonor) Then Me.DataCombo2.Visible = True : Me.DataCombo2.Enabled = True : Me.Label6.Visible = True : GoTo dimmichitesei
		If F_UsaContatto(Id_ContoIntroiti) Then Me.DataCombo2.Visible = True : Me.DataCombo2.Enabled = True : Me.Label6.Visible = True : GoTo dimmichitesei
		If F_UsaBadge(F_AvereIntroitiLocoDonor) Then Me.DataCombo2.Visible = True : Me.DataCombo2.Enabled = True : Me.Label6.Visible = True : GoTo dimmichitesei
		If F_UsaBadge(F_DareIntroitiDonor) Then Me.DataCombo2.Visible = True : Me.DataCombo2.Enabled = True : Me.Label6.Visible = True : GoTo dimmichitesei
		If F_UsaBadge(Id_ContoIntroiti) Then Me.DataCombo2.Visible = True : Me.DataCombo2.Enabled = True : Me.Label6.Visible = True : GoTo dimmichitesei

		'in qualsiasi altro caso
		Me.DataCombo2.Visible = False
		' When hidden, the contact combo is still left enabled.
		Me.DataCombo2.Enabled = True
		Me.Label6.Visible = False
dimmichitesei:

		' Only idconto of the row with id 1 is used; if no such row exists, C_ContoInvio keeps
		' whatever it held before.
		rrcd0.Open("SELECT  idconto, IDConto1 From TabellaContiUtiliTransfersHq where id = 1 ", cn, 2, 2)
		If Not rrcd0.EOF Then
			rrcd0.MoveFirst()
			C_ContoInvio = rrcd0.Fields("idconto").Value
		End If
		rrcd0.Close()



		Combo7.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", F_AvereIntroitiLocoDonor())
		On Error Resume Next

		' The currency list depends on the competence office, but with project 10000001 the global
		' office's list replaces it.
		TblInput = StringaCaricaValute(C_SedeCompetenza)
		If Not IsNt((C_ProgettoRendiconto)) And C_ProgettoRendiconto = 10000001 Then TblInput = StringaCaricaValute(Id_SedeGlobale)
		CaricaValoriControlli.CaricaCB(Me.DataCombo3, TblInput, "descrizione", "id")

		On Error Resume Next
		' ComboSedeAmm is shown only when UsaSedeAmm is true, yet both office combos are filled in
		' either case.
		If UsaSedeAmm() = True Then
			Me.ComboSedeAmm.Visible = True
			Me.ComboSedeAmm.Enabled = True
		Else
			Me.ComboSedeAmm.Visible = False
			Me.ComboSedeAmm.Enabled = True
		End If
		CaricaValoriControlli.CaricaCB(Me.ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
		CaricaValoriControlli.CaricaCB(Me.ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
		Me.ComboSede.Text = "Seleziona"
		' The "Seleziona" placeholder stays only when C_SedeCompetenza is empty.
		If Not IsNt((C_SedeCompetenza)) Then Me.ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
		C_ContoTransfers = F_ContoTransfers

		' A set Id_Progetto takes priority and opens in project mode; otherwise a nonzero
		' Id_Transferhq loads that transfer, and with neither the shared ids are reset and the
		' transaction number is set to 0.
		If Not IsNt((Id_Progetto)) Then
			C_ProgettoRendiconto = Id_Progetto
			C_Progetto = Id_Progetto

            Visualizza_G()

		ElseIf Not (Id_Transferhq = 0) Then
			Visualizza()
		Else
			C_SedeCompetenza = 0
			C_ProgettoRendiconto = 0
			C_Progetto = 0
			C_Progetto = 0
			C_contobanca = 0
            Numerotransazione.Text = 0

        End If
        ' Frame4 and Frame5 are disabled whichever mode was chosen above.
        Frame4.Enabled = False
        Frame5.Enabled = False

        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormTransferhqLocoIncassoDonorCorr()

        VariabiliComuni.NomeTabella = "InserimentoProgetto" & ModuliUniversali.Controlla_stringa(ApriDbSede.NomePc)

        ' In replication, the project, contact, currency and office values waiting in
        ' VariabiliComuni are copied onto the form and then zeroed. A later opening therefore does
        ' not pick them up, and the transaction number is blanked.
        If IsLd("i_partita_doppiaAmantiXls") And Not IsNt((Id_Valuta)) And Replicate = True Then

            C_ProgettoRendiconto = VariabiliComuni.Id_Progetto
            Me.DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", VariabiliComuni.Id_Progetto)
            C_Contatto = VariabiliComuni.Id_Contatto
            Me.DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            C_Valuta_2 = VariabiliComuni.Id_Valuta
            DataCombo3.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta_2)
            C_SedeAmm = VariabiliComuni.Id_SedeAmm
            C_SedeCompetenza = VariabiliComuni.Id_SedeAmm
            ' For project ids above 10000001 the competence office comes from the project;
            ' otherwise it equals the administrative office.
            If VariabiliComuni.Id_Progetto > 10000001 Then
                C_SedeCompetenza = Sede_progetto(VariabiliComuni.Id_Progetto)
            End If
            Me.ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            Me.ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            VariabiliComuni.Id_Valuta = 0
            VariabiliComuni.Id_SedeAmm = 0
            VariabiliComuni.Id_Contatto = 0
            VariabiliComuni.Id_Progetto = 0
            Numerotransazione.Text = ""

        End If
        ' Replicate is cleared on every load, so carried values are applied at most once.
        VariabiliComuni.Replicate = False
        VisualizzaC()
        Iddate.Focus()


	End Sub

	''' <summary>
	''' Both the VariabiliComuni copies and the unqualified names of transaction number, passage
	''' office and transfer id are zeroed before Back_Form runs.
	''' </summary>
	Private Sub TransferhqLocoIncassoDonorCorr_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next

        VariabiliComuni.N_transizione = 0
        VariabiliComuni.Sede_Passaggio = 0
        VariabiliComuni.Id_Transferhq = 0

        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0


		Back_Form()
	End Sub


	Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Grossbirr.Enter
		Grossbirr.Select(0, VB.Len(Grossbirr.Text))
	End Sub

	''' <summary>
	''' A numeric zero keeps focus on the gross field; a nonzero value is normalised by
	''' ControllaVirgola, shown with 2 decimals and focus moves to the net field; non-numeric text
	''' is selected for retyping.
	''' </summary>
	Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Grossbirr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNumeric(Grossbirr.Text) Then
				If Grossbirr.Text = 0 Then
					Grossbirr.Focus()
				Else
					Dim Testo As String = Grossbirr.Text
					Call ControllaVirgola(Testo)
					Grossbirr.Text = FormatNumber(Testo, 2)
					NetTransferred.Focus()
				End If

			Else
                Grossbirr.Select(0, VB.Len(Grossbirr.Text))
                Grossbirr.Focus()

            End If

		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' Leaving forces both amounts to numeric text ("0,00" uses a comma decimal), so the later
	''' division in NetTransferred_KeyPress has numbers to work on.
	''' </summary>
	Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Grossbirr.Leave
		If Not IsNumeric(Grossbirr.Text) Then
			Grossbirr.Text = "0,00"
		Else
			Grossbirr.Text = FormatNumber(Grossbirr.Text, 2)
		End If
		If Not IsNumeric(NetTransferred.Text) Then
			NetTransferred.Text = "0,00"
		End If
	End Sub

	Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
		Iddate.Select(0, VB.Len(Iddate.Text))
	End Sub

	Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' An empty date jumps straight to the key pass-through and focus stays put.
			If IsNt(Iddate.Text) Then GoTo hell
			Val_Data = Iddate.Text
			' Formatta_data rewrites Val_Data and sets valida; an invalid non-empty date keeps
			' focus with the text selected.
			Formatta_data(Val_Data, valida)
			If valida = False And Not IsNt(Val_Data) Then
				Iddate.Select(0, VB.Len(Iddate.Text))
				Iddate.Focus()
			ElseIf valida = True Then
				Iddate.Text = Val_Data
                DcProgetto.Focus()
            End If
            ' This also moves focus to the project when validation failed but Val_Data ended up
            ' empty.
            If Not (valida = False And Not IsNt(Val_Data)) Then DcProgetto.Focus()
        End If
hell:
        eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

    Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter
        On Error Resume Next
        ' Both amounts get "0,00" defaults before the net text is selected.
        If Not IsNumeric(Grossbirr.Text) Then Grossbirr.Text = "0,00"
        If IsNt(NetTransferred.Text) Then NetTransferred.Text = "0,00"

        NetTransferred.Select(0, VB.Len(NetTransferred.Text))
    End Sub


    Private Sub NetTransferred_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NetTransferred.KeyUp
        Dim KeyCode As Short = e.KeyCode
        ' The modifier bits in the high word of KeyData give Shift 1, Control 2, Alt 4, so only a
        ' bare F9 or F10 fills the net amount.
        Dim Shift As Short = e.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then 'INSERISCI
            NetTransferred.Text = FormatNumber(Cambio, 2)
        End If
        If KeyCode = System.Windows.Forms.Keys.F10 And Shift = 0 Then 'INSERISCI
            NetTransferred.Text = FormatNumber(Cambio, 2)
        End If

    End Sub
    ''' <summary>
    ''' Returns 0 when the date is missing or invalid, the currency text is empty, or it matches the
    ''' pattern "euro", which has no wildcards.
    ''' </summary>
    Private Function Cambio() As Decimal
        Cambio = 0

        If Not IsDate(Iddate.Text) Or IsNt(Iddate.Text) Then Exit Function
        If IsNt(DataCombo3.Text) Then Exit Function
        If DataCombo3.Text Like "euro" Then Exit Function

        Dim Dta As Date
        Dim TassoD As Decimal
        ' The rate is looked up for the first day of the entry's month: a date of 17 March gives 1
        ' March of that year, and a row matches when its inizio..fine range covers that day.
        Dta = DateSerial(Year(Iddate.Text), Month(Iddate.Text), 1)

        sql = "select * from "
        If F_UsaUic() = True Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If
        sql = sql & vbCrLf & " where (" & vbCrLf & " (inizio <=" & StringaData(Dta) & ")" & vbCrLf & " and  " & vbCrLf & " (fine >=" & StringaData(Dta) & ")" & vbCrLf & ") AND "
        ' The currency is matched by the combo's display text against isoValuta, with single
        ' quotes doubled.
        sql = sql & vbCrLf & " ( isoValuta = '" & Replace(DataCombo3.Text, "'", "''") & "' )"

        ' Newest Inizio first, so the most recent covering row is read.
        sql = sql & vbCrLf & " ORDER BY Inizio desc"
        rrcd30.Open(sql, cn, 1, 2)
        On Error Resume Next

        If rrcd30.EOF Or rrcd30.BOF Then
            Cambio = 0

        Else
            Dim Tss As Double
            Tss = rrcd30.Fields("Tasso").Value
            ' The rate is scaled by 1,000,000 to an integer and the quotient scaled back, which
            ' divides by the rate rounded to 6 decimals: Tasso 1.234567 gives 1234567, and gross
            ' 1000 gives 1000 / 1234567 * 1000000 = 810.00.
            If Not IsNt((Tss)) Then TassoD = Math.Round(Tss * 1000000)
            If IsNt((TassoD)) Then
                MsgBox(S_WrongData)
                Cambio = 0
            Else
                Cambio = Math.Round(((Grossbirr.Text + 0) / TassoD) * 1000000, 2)
            End If
        End If
        rrcd30.Close()

    End Function


    Private Sub NetTransferred_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            ' Numeric text is normalised and formatted before focus goes to the description;
            ' anything else becomes 0,00 and focus stays.
            If IsNumeric(NetTransferred.Text) Then
                Dim Testo As String = NetTransferred.Text
                Call ControllaVirgola(Testo)

                NetTransferred.Text = FormatNumber(Testo, 2)

                Description.Focus()
            Else
                NetTransferred.Text = FormatNumber(0, 2)
            End If
            ' For currency ids above 1001 the rate is gross divided by net to 6 decimals: gross
            ' 1000 and net 810 give 1.234568. For 1001 gross is zeroed and the rate is 1, and
            ' lower ids leave ExchangeRate unchanged.
            If Not IsNt(NetTransferred.Text) AndAlso CDbl(NetTransferred.Text) <> 0 And C_Valuta_2 > 1001 Then
                xRate = Math.Round(((Grossbirr.Text) / NetTransferred.Text), 6)
                ExchangeRate.Text = FormatNumber(xRate, 6)
            ElseIf C_Valuta_2 = 1001 Then
                Grossbirr.Text = "0,00"
                ExchangeRate.Text = FormatNumber(1, 6)

            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Project mode shows the project and takes its idsede as the competence office. It then
    ''' reloads the accounts and that office's currencies, or the global list for project 10000001,
    ''' and restores the currency text from C_Valuta_2. Combo7 is set from F_AvereIntroitiDonor
    ''' here, not the account used at load.
    ''' </summary>
    Private Sub Visualizza_G()

        On Error Resume Next
        Me.DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
        TblInput = "select * from Progetti where id = " & C_ProgettoRendiconto
        ' C_sede_1 falls back to Id_SedeGlobale when empty.
        If IsNt((C_sede_1)) Then C_sede_1 = Id_SedeGlobale

        rrcd0.Open(TblInput, cn, 1, 2)
        C_SedeCompetenza = rrcd0.Fields("idsede").Value
        rrcd0.Close()
        If Not IsNt((C_SedeCompetenza)) Then Me.ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

        Call Carica_Conti()

        CaricaValoriControlli.CaricaCB(Me.DataCombo3, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")

        If C_ProgettoRendiconto = 10000001 Then CaricaValoriControlli.CaricaCB(Me.DataCombo3, StringaCaricaValute(Id_SedeGlobale), "descrizione", "id")

        On Error Resume Next
        Me.DataCombo3.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta_2)
        Combo7.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", F_AvereIntroitiDonor)


        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub


End Class
