' Drives a data-entry form that records a transfer. The user enters balance and report dates,
' project, offices, bank and expense accounts, currency and amounts, and Command1 validates them
' and passes them to the save routines. Load uses shared values (Id_Progetto, Id_Transferhq,
' N_transizione, Replicate) to decide whether the form opens blank, on an existing transfer or as
' a copy, and FormClosed resets them. Enter or Tab moves focus from field to field. The amount
' handlers keep ExchangeRate equal to the gross amount divided by the net amount, rounded to six
' decimals.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class TransfersLoanHq
	Inherits System.Windows.Forms.Form
	
	'C_ progetto di input
	'C progetto di rendiconto
	'C sede di input
	'C conto banca input
	'C Conto Spese input
	'C Tasso di cambio
	'Valuta di tipo input
	'Sede amministrativa
	
	'Controllo se la data è corretta
	'C_ Sede conto fornitore
	' C_ sede conto trasfer
	
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Saving goes through a fixed chain of checks. Each failed check moves focus to the field
        ' to fix and returns without saving, so the user presses the button again. Of the two
        ' dates only the balance date must be valid; an invalid report date is replaced by the
        ' balance date.
        If Not IsDate(IdDataBilancio.Text) Then
            IdDataBilancio.Focus()
            Exit Sub
        End If
        If Not IsDate(Iddate.Text) Then
            Iddate.Text = IdDataBilancio.Text
        End If
        If IsNothing.IsNt(C_progetto_Crendiconto_C) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        ' With no office chosen, project ids above 10000000 get their office from Sede_progetto.
        ' For example, project 10000025 has its office looked up, while project 500 sends the user
        ' to ComboSede.
        If IsNothing.IsNt(C_SedeC) Then
            If C_progetto_Crendiconto_C > 10000000 Then
                C_SedeC = Funzioni.Sede_progetto(C_progetto_Crendiconto_C)
            Else
                ComboSede.Focus()
                Exit Sub
            End If
        End If
        ' An empty administrative office is set to the operating office, but the method still
        ' stops. The default then shows in ComboSedeAmm, and the user confirms it with a second
        ' click.
        If IsNothing.IsNt(C_SedeAmm) Then
            C_SedeAmm = C_SedeC
            ComboSedeAmm.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Description.Text) Then
            Description.Focus()
            Exit Sub
        End If
        ' ControllaDate checks both dates against the reporting project and Sede_Passaggio; a
        ' false result rejects the entry with S_WrongDate.
        If Funzioni_datadefinitiva.ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
            IdDataBilancio.Focus()
            Exit Sub
        End If
        ' A transfer account must come back from F_ContoInviiTraloco before anything is saved.
        If IsNothing.IsNt(Funzioni_leggi_conto_fornitori.F_ContoInviiTraloco) Then
            DCBanca1.Focus()
            Exit Sub
        End If
        ' The expense account is needed only when a bank charge is typed; with Bankcharges empty,
        ' the check passes without a DcSpese choice.
        If IsNothing.IsNt(C_ContoSpese_C) And Not IsNothing.IsNt(Bankcharges.Text) Then
            DcSpese.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_ContoBanca_C) Then
            DCBanca1.Focus()
            Exit Sub
        End If
        ' TblInput3 is set to TransfersHQ before the save routines run.
        TblInput3 = "TransfersHQ"


        If ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
            IdDataBilancio.Focus()
            Exit Sub
        End If
        ' The rate and the amount fields must all be numeric, and a currency must have been
        ' chosen, since C_Valuta_2_C is nonzero only after a DataCombo3 selection.
        If Not IsNumeric(ExchangeRate.Text) Then
            MsgBox(S_NonCompleto)
            ExchangeRate.Focus()
            Exit Sub
        End If
        If Not IsNumeric(NetTransferred.Text) Then
            MsgBox(S_NonCompleto)
            Exit Sub
        End If
        If Not IsNumeric(NetTransferred.Text) Then
            MsgBox(S_NonCompleto)
            NetTransferred.Focus()
            Exit Sub
        End If
        If Not IsNumeric(grossbirr.Text) Then
            MsgBox(S_NonCompleto)
            grossbirr.Focus()
            Exit Sub
        End If
        If Not IsNumeric(received.Text) Then
            MsgBox(S_NonCompleto)
            received.Focus()
            Exit Sub
        End If
        If C_Valuta_2_C = 0 Then
            MsgBox(S_NonCompleto)
            DataCombo3.Focus()
            Exit Sub
        End If
        ' From here, a runtime error in the sign inversion or the save steps jumps to ErrSalva.
        ' That skips the clearing below, so the user can correct the entry and retry.
        On Error GoTo ErrSalva
        Cursor = Cursors.AppStarting
        ' InvertiSegno runs before saving only when Check3 is ticked, and the handler repeats it
        ' on failure.
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
            InvertiSegno
        End If
        ' The save steps run in this order, with Close_rrcd between the first two.
        AggLgg_Trasf_HqToHq
        Close_rrcd
        Salva_Trasf_HqToHq
        SalvaRiga()
        On Error GoTo 0
        ' Only the transaction number, transfer id, contact and amount fields are reset. Dates,
        ' project, offices, accounts and currency stay on screen for the next entry.
        Numerotransazione.Text = 0
        Id_Transferhq = 0
        Cursor = Cursors.Default
        ' Clear
        C_Contatto = 0
        grossbirr.Text = "0,00"
        NetTransferred.Text = "0,00"
        ExchangeRate.Text = "0,00"
        NetTransferred.Text = "0,00"
        Bankcharges.Text = "0,00"
        received.Text = "0,00"


        Inserimento = False

        ' A form opened for a given N_transizione closes after one save, clearing that number and
        ' Sede_Passaggio first.
        If Not IsNothing.IsNt(N_transizione) Then
            N_transizione = 0
            Sede_Passaggio = 0
            Me.Close()
            Exit Sub
        End If

        N_transizione = 0
        Sede_Passaggio = 0
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        ' What happens next depends on which names IsLd reports. Most matches close the form,
        ' while Find_error_badge and Irsocietari leave it open for another entry, as does no match
        ' at all.
        If IsLd("Find_error") Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("Find_error_badge") Then
            Exit Sub
        End If

        If IsLd("MovimentiFiltri_Pd") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("movimenti_contiNR") Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("e_Transferhq") Then
            Me.Close()
            Exit Sub
        End If
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then

            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
            Me.Close()
            Exit Sub
        End If

        
        If IsLd("movimentisal") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("correzione_contabilità") Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("MovimentiFiltri_Pd") Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("movimenti_contabilità_Cerca") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("movimentisal") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("e_Transferhq") Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("movimentiBadge_filtra") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("movimenti_Badge") Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("movimenti_mastri_trasf") Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("i_partita_doppiaAmantiXls") Then
            Me.Close()
            Exit Sub
        End If

        If IsLd("Irsocietari") Then
            Exit Sub
        End If
        Exit Sub

ErrSalva:
        ' A failed save keeps the entry on screen, with the signs as they were typed.
        Cursor = Cursors.Default
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then InvertiSegno()
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' The chosen currency id goes into C_Valuta_2_C, which Command1 requires to be nonzero, and
	''' focus moves on to the gross amount.
	''' </summary>
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
		If DataCombo3.SelectedValue Is Nothing Then
			Exit Sub
		End If
		C_Valuta_2_C = DataCombo3.SelectedValue
		DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
		grossbirr.Focus()
	End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) is marked handled so the key is not processed further, and focus moves
    ''' to grossbirr.
    ''' </summary>
    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            grossbirr.Focus()
        End If
    End Sub
	
	Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave
	End Sub
	
	''' <summary>
	''' The whole description is selected on entry, so typing replaces it.
	''' </summary>
	Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
		With Description
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	''' <summary>
	''' Enter or Tab moves on to the bank account only when a description has been typed; otherwise
	''' focus stays here.
	''' </summary>
	Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNothing.IsNt(Description.Text) Then
                DCBanca1.Focus()
                Exit Sub
            End If
        End If
    End Sub
	
	''' <summary>
	''' The rate is recomputed on entry as gross divided by net, to six decimals. For example, gross
	''' 1500 and net 1200 give 1.25. A non-numeric gross amount is first reset to zero so the
	''' division has a number.
	''' </summary>
	Private Sub ExchangeRate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExchangeRate.Enter
		If Not IsNumeric(grossbirr.Text) Then
			grossbirr.Text = "0,00"
		End If
		If Not IsNothing.IsNt(NetTransferred.Text) Then
			ExchangeRate.Text = VB.FormatNumber(grossbirr.Text / NetTransferred.Text, 6)
		End If
		With ExchangeRate
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	Private Sub ExchangeRate_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExchangeRate.Leave
		' Dots become commas, so 1.25 typed becomes 1,25, matching the comma form of the 0,00
		' defaults. A value that is still not numeric keeps focus here, yet Frame5 is shown either
		' way.
		ExchangeRate.Text = Replace(ExchangeRate.Text, ".", ",")
		If Not IsNumeric(ExchangeRate.Text) Then
			ExchangeRate.SelectionStart = 0
			ExchangeRate.SelectionLength = Len(ExchangeRate.Text)
			ExchangeRate.Focus()
		End If
		Frame5.Visible = True
	End Sub
	
	Private Sub TransfersLoanHq_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' With Resume Next, a failing query or missing row below is skipped and the next line
        ' runs. Controls are then left empty instead of the form stopping.
        On Error Resume Next
		Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
		C_SedeAmm = 0
		' Sede_Passaggio is normalised to 0 when IsNt reports it empty.
		If IsNothing.IsNt(Sede_Passaggio) Then
			Sede_Passaggio = 0
        End If

        Carica_Conti_C()

        ' Only projects whose chiuso flag is 0 or null are listed, ordered by short title.
        CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "titolobreve", "id")

        On Error Resume Next
        TblInput = "SELECT Valute.Id, Valute.Descrizione From Valute "
        TblInput = TblInput & " ORDER BY Valute.Descrizione"

        CaricaCB(DataCombo3, TblInput, "Descrizione", "id")

        On Error Resume Next

        ' Both office combos are filled from the same office list, shown by city and keyed by
        ' idsede.
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "città", "idsede")

        ComboSede.Text = "Seleziona"

        ' C_SedeCompetenza, when set, becomes the default operating office.
        C_SedeC = 0
        If Not IsNothing.IsNt(C_SedeCompetenza) Then
            C_SedeC = C_SedeCompetenza
        End If

        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        ' The transfer account name is read from Conti by the id from F_ContoInviiTraloco.
        ' DcTransfer.Text is set again further down with the report column appended.
        TblInput = "select * from Conti where IdConto = "
        TblInput = TblInput & F_ContoInviiTraloco()
        rrcd0.Open(TblInput, cn, 3, 3)
        DcTransfer.Text = rrcd0.Fields("nomeconto").Value
        rrcd0.Close()

        ' There are three ways to open the form: with a project preselected, on an existing
        ' transfer (Id_Transferhq nonzero), or blank as a new entry.
        If Not IsNothing.IsNt(Id_Progetto) Then

            C_progetto_Crendiconto_C = Id_Progetto
            C_progetto_C = Id_Progetto
            Visualizza()

        ElseIf Id_Transferhq <> 0 Then
            Inserimento = False
            Visualizza()
        Else
            ' A new entry clears the project, bank and expense selections, starts at transaction 0
            ' and sets Inserimento.
            If IsNothing.IsNt(C_SedeCompetenza) Then C_SedeC = 0
            C_progetto_Crendiconto_C = 0
            C_progetto_C = 0
            C_progetto_C = 0
            C_ContoBanca_C = 0
            C_ContoSpese_C = 0
            Numerotransazione.Text = 0
            Inserimento = True
        End If


        Frame4.Enabled = False
		Frame5.Enabled = False
		On Error Resume Next
		ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormTransfersLoanHq
        C_SedeOrigine = 0
        C_SedeDestino = 0
        C_Contatto = 0
        ' NomeTabella is built per machine from NomePc passed through Controlla_stringa.
        NomeTabella="InserimentoProgetto" & Controlla_stringa(NomePc)
		' UsaSedeAmm decides whether the administrative office combo and its label are shown.
		If UsaSedeAmm() = True Then
			ComboSedeAmm.Visible = True
			Label14.Visible = True
		Else
			ComboSedeAmm.Visible = False
			Label14.Visible = False
		End If
		With DcTransfer
			.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", F_ContoInviiTraloco)
		End With

        C_Contatto = 0

        ' When opened for a transaction number, the dates and reporting project are read from the
        ' PartitaDoppia row with that number at office Sede_Passaggio. If no row matches, the
        ' fields stay as they were.
        If Not IsNothing.IsNt(N_transizione) Then
            sql = "SELECT * FROM PartitaDoppia "
            sql = sql & vbCrLf & " WHERE NumeroTransazione = " & N_transizione
            sql = sql & vbCrLf & " and idsede = " & Sede_Passaggio
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                IdDataBilancio.Text = rrcd0.Fields("dataTransazione").Value
                Iddate.Text = rrcd0.Fields("DataReport").Value
                C_progetto_Crendiconto_C = rrcd0.Fields("idprogettorendiconto").Value

            End If
            rrcd0.Close()

        End If
        ' The date check runs only when both dates and a project are present. A failure closes the
        ' form before any editing.
        If Not IsNothing.IsNt(IdDataBilancio.Text) And Not IsNothing.IsNt(Iddate.Text) And Not IsNothing.IsNt(C_progetto_Crendiconto_C) Then

            If Funzioni_datadefinitiva.ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
                Me.Close()
                Exit Sub
            End If

        End If

        ' Copy mode applies when IsLd reports i_partita_doppiaAmantiXls, a currency id is waiting
        ' and Replicate is set. The project, currency and offices then come from the Id_ values,
        ' and projects above 10000000 again take their office from Sede_progetto.
        If IsLd("i_partita_doppiaAmantiXls") And Not IsNothing.IsNt(Id_Valuta) And Replicate Then
            C_progetto_Crendiconto_C = Id_Progetto
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

            C_Valuta_2_C = Id_Valuta
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2_C)
            C_SedeAmm = Id_SedeAmm
            C_SedeC = Id_SedeAmm
            If Id_Progetto > 10000000 Then
                C_SedeC = Sede_progetto(Id_Progetto)
            End If

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)

            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            DcTransfer.Text = CaricaValore("conti", "nomeconto", "idconto", F_ContoInviiTraloco)

            ' The Id_ values are cleared and the transaction number blanked, so the copy is saved
            ' as a new entry and a later opening does not reuse them.
            Id_conto = 0
            Id_Progetto = 0
            Id_SedeAmm = 0
            Id_Valuta = 0

            Numerotransazione.Text = ""

            Iddate.Focus()
        End If
        ' Replicate is reset on every load, so copy mode lasts for one opening only.
        Replicate = False
        If Not IsNothing.IsNt(Id_Transferhq) Then
            Visualizza()
        End If

        IdDataBilancio.Focus()

	End Sub
	
	''' <summary>
	''' The shared transaction number, office and transfer id are cleared, so the next opening
	''' starts blank unless the caller sets them again; Back_Form runs last.
	''' </summary>
	Private Sub TransfersLoanHq_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		N_transizione = 0
		Sede_Passaggio = 0
		Id_Transferhq = 0
        Back_Form()

	End Sub
	
	''' <summary>
	''' The gross amount is selected on entry, so typing replaces it.
	''' </summary>
	Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter
		With grossbirr
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	''' <summary>
	''' Enter or Tab on a nonzero number passes it through ControllaVirgola, formats it to two
	''' decimals and moves to NetTransferred. Zero or non-numeric text keeps focus here.
	''' </summary>
	Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(grossbirr.Text) Then
				If grossbirr.Text = 0 Then
					grossbirr.Focus()
				Else
                    Dim TestoInp As String
                    TestoInp = grossbirr.Text
					ControllaVirgola(TestoInp)
					grossbirr.Text = VB.FormatNumber(TestoInp, 2)
					NetTransferred.Focus()
				End If
			Else
				grossbirr.SelectionStart = 0
				grossbirr.SelectionLength = Len(grossbirr.Text)
				grossbirr.Focus()
			End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the gross field always leaves numbers in both amount fields and stores the rate in
    ''' xRate_C as well as in ExchangeRate. When IsNt reports NetTransferred empty, the rate falls
    ''' back to 1.
    ''' </summary>
    Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Leave
        If Not IsNumeric(grossbirr.Text) Then
            grossbirr.Text = "0,00"
        Else
            grossbirr.Text = VB.FormatNumber(grossbirr.Text, 2)
        End If

        If Not IsNumeric(NetTransferred.Text) Then
            NetTransferred.Text = "0,00"
        End If
        If Not IsNothing.IsNt(NetTransferred.Text) Then
            xRate_C = Math.Round(grossbirr.Text / NetTransferred.Text, 6)
            ExchangeRate.Text = VB.FormatNumber(xRate_C, 6)
        Else
            xRate_C = 1
            ExchangeRate.Text = VB.FormatNumber(xRate_C, 6)
        End If
    End Sub
	
	Private Sub IdDataBilancio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IdDataBilancio.Enter
		With IdDataBilancio
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	''' <summary>
	''' Formatta_data rewrites Val_Data and sets valida. A valid date replaces the text and is
	''' copied to Iddate, so the report date follows the balance date unless it is changed later.
	''' Empty text does nothing.
	''' </summary>
	Private Sub IdDataBilancio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IdDataBilancio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNothing.IsNt(IdDataBilancio.Text) Then Exit Sub
			Val_Data = IdDataBilancio.Text
			Formatta_data(Val_Data, valida)
			' An invalid, non-empty date is selected and keeps focus.
			If valida = False And Not IsNothing.IsNt(Val_Data) Then
				IdDataBilancio.SelectionStart = 0
				IdDataBilancio.SelectionLength = Len(IdDataBilancio.Text)
				IdDataBilancio.Focus()
				Exit Sub
			ElseIf valida = True Then
				IdDataBilancio.Text = Val_Data
				If Not IsNothing.IsNt(IdDataBilancio.Text) Then
					IdDataBilancio.Text = Val_Data
					Iddate.Text = IdDataBilancio.Text
				End If
				DcProgetto.Focus()
			End If
			DcProgetto.Focus()
        End If
    End Sub

    ''' <summary>
    ''' An empty net amount is prefilled by converting the gross amount with F_CambioInforEuro at
    ''' the balance date. The currency is passed by its displayed description, not its id. This
    ''' needs a gross amount, a currency and a valid balance date.
    ''' </summary>
    Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter
        If IsNothing.IsNt(NetTransferred.Text) Then
            If Not IsNothing.IsNt(grossbirr.Text) And Not IsNothing.IsNt(DataCombo3.Text) And IsDate(IdDataBilancio.Text) Then
                ' Exchange rate of data ?
                NetTransferred.Text = Funzioni_Tassi_Di_cambio.F_CambioInforEuro(CDec(grossbirr.Text), CDate(IdDataBilancio.Text), (DataCombo3.Text))
            End If
        End If
        With NetTransferred
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab on a numeric net amount formats it to two decimals and sets the rate to gross
    ''' over net, rounded to six places; for example, 1000 over 800 gives 1.25. Non-numeric text
    ''' becomes zero and focus does not move.
    ''' </summary>
    Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(NetTransferred.Text) Then
                Dim TestoInp As String
                TestoInp = NetTransferred.Text
                ControllaVirgola(TestoInp)
                NetTransferred.Text = VB.FormatNumber(TestoInp, 2)
                If Not IsNothing.IsNt(NetTransferred.Text) Then ExchangeRate.Text = Math.Round(grossbirr.Text / NetTransferred.Text, 6)

                Bankcharges.Focus()
            Else
                NetTransferred.Text = VB.FormatNumber(0, 2)
            End If
        End If
    End Sub
End Class
