' Edits a stored note for a customer, chosen by the shared Id_Nota, and posts it again: "V" notes
' on sales or "VR" returns/credits. On load it fills the lookup combos and calls
' Visualizza_Intestazione, which reads the note's detail row, header and description back into the
' controls. Key handlers then move focus field by field: date, customer, payment, description,
' project, branch, account, amount. Form-level fields such as C_Contatto, C_Progetto, C_SedeT,
' c_conto1, C_Pagamento and tipoiva carry those choices between handlers. On confirmation,
' Command1_Click rewrites the double-entry rows of transaction N_transizione through Aggiorna_Iva
' and the note tables through Aggiorna_Archivi, prints the reports, resets the shared ids and
' closes.
Partial Class I_Nota_Modifica
	Dim Nr_Contatore_Reso As Double
	''' <summary>
	''' Branch id of the note's detail row; Aggiorna_Iva also writes it to idsedecompetenza and
	''' idsedeamm on both ledger rows.
	''' </summary>
	Dim C_SedeT As Double
	''' <summary>
	''' Account picked in DCBItem; it becomes the counter-entry account in partitadoppia and the
	''' idconto of the Notadettaglio row.
	''' </summary>
	Dim c_conto1 As Double
	''' <summary>
	''' Customer id from DataCombo2; most validations stop and refocus the customer combo while it
	''' is empty.
	''' </summary>
	Dim C_Contatto As Double
	Dim C_Aliquota As Double
	Dim S_IndMail As String
	Dim NumeroBolla As Double
	Dim ImportoConVirgola As String
	Dim C_Progetto As Double
	Dim C_Detrazione As Double
	Dim Intestazione As Boolean
	''' <summary>
	''' Read by Visualizza_Intestazione from the contact's tipoanagrafica, then overwritten by the
	''' header's idconto; Controlla refuses to pass while it is empty.
	''' </summary>
	Dim TipoNota As Double
	Dim tuttibi As Double
	Dim I_arr As Double
	Dim C_Conto As Double
	Dim C_IdGruppo As Double
	Dim C_Id_Gruppo1 As Double
	Dim C_IdNota As Double
	Dim C_TotaleVendite As Decimal
	''' <summary>
	''' "V" or "VR" in this form; it picks the report names, the description prefix and which ledger
	''' column takes the amount.
	''' </summary>
	Dim tipoiva As String
	Dim C_descrizioneNota As String
	Dim sql As String
	Dim valida As Boolean
	Dim C_Stato As Double
	Dim C_statoSpedizione As Double
	Dim C_statoAmministrazione As Double
	Dim Nr_Contatore_Iva As Double
	Dim C_Pagamento As Double
	Dim NomeTemp As String
	''' <summary>
	''' Date part of contatorend.iddate for the note's year, set by Leggi_Data_Definitiva and
	''' MemorizzaData.
	''' </summary>
	Dim Data_definitiva As Date
	Dim N_NotaDettaglio As Double
	Dim Val_Data As String
	Dim Totale_Iva As Decimal
	''' <summary>
	''' IdAutonumber of the NotaIntestazione row loaded by Visualizza_Intestazione, kept as text.
	''' </summary>
	Dim N_rigaIntestazione As String
	Dim C_traiva As Double
	Dim C_TraIva1 As Double
	''' <summary>
	''' Key of the NotaDettaglio row being edited; zero makes Salvataggio_Contropartite add a new
	''' row instead.
	''' </summary>
	Dim N_riga As Double
	Dim NN_riga As Double

	''' <summary>
	''' Puts today's date into an empty field and selects all the text, so typing replaces it
	''' instead of appending.
	''' </summary>
	Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
		If IsNothing.IsNt(Data.Text) Then Data.Text = Today
		With Data
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub

	''' <summary>
	''' Only Enter (ASCII 13) triggers validation; other keys pass through unchanged.
	''' </summary>
	Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			If Not IsNothing.IsNt(Data.Text) Then
				Val_Data = Data.Text
				' The code then reads Val_Data and valida as the outcome of Formatta_data: valida
				' False keeps the user in the field with the text selected, True writes back the
				' normalised text.
				Formatta_data(Val_Data, valida)
				If Not valida Then
					Data.SelectionStart = 0
					Data.SelectionLength = Len(Data.Text)
					Data.Focus()
				Else
					Data.Text = Val_Data
				End If
			Else
				Data.Focus()
				Exit Sub
			End If
			If Not IsDate(Data.Text) Then
				Data.Focus()
				Exit Sub
			End If
            ' Both ends of the range are the same date, checked against the current project and
            ' Sede_Passaggio; a rejected date shows S_WrongDate and focus stays here.
            If Not ControllaDate(CDate(Data.Text), CDate(Data.Text), C_Progetto, Sede_Passaggio) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Data.Focus()
                Exit Sub
            End If
            DataCombo2.Focus()
		End If
		' Keeps the key-handling pattern where a KeyAscii of 0 means the keystroke is swallowed
		' via Handled.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' Reloads the DCBItem account list only once a project is set, so DcProgetto_Leave is what
	''' fills the account choices.
	''' </summary>
	Private Sub CaricaConti()
		Dim CheckClng As Boolean
		CheckClng = IsNothing.IsNt(C_Progetto)
		If CheckClng Then
		Else
			TblInput = "select "
			TblInput = TblInput & " IdConto, "
			' Each entry shows the account name followed by its report code, and the list is
			' sorted on that combined text.
			TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto,"
			TblInput = TblInput & " IdProgetto,"
			TblInput = TblInput & " IdGruppoCoge,"
			TblInput = TblInput & " conti.IDTipoConto, "
			TblInput = TblInput & " conti.idmastro,  "
			TblInput = TblInput & " gruppicoge.budgetitem"
			TblInput = TblInput & " from conti "
			TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
			TblInput = TblInput & " WHERE "
			' Only accounts with idmastro 1 are listed, and report codes ending in ".0" are left
			' out: "12.0" is excluded while "12.3" is kept.
			TblInput = TblInput & "  conti.idmastro = 1 and not contoreport like '%.0'"
			TblInput = TblInput & " order by NomeConto + ' ' +  contoreport"
            CaricaCB(DCBItem, TblInput, "NomeConto", "idconto")
			CheckClng = Not IsNothing.IsNt(c_conto1)
			If CheckClng Then
				' Restores the previously chosen account after the list reload, showing its name
				' without the report code.
				DCBItem.Text = CaricaValore("Conti", "nomeconto As nomeconto", "idconto", c_conto1)
			End If
		End If
	End Sub

	''' <summary>
	''' Returns the sum of PrezzoUnitario over all NotaDettaglio rows of Id_Nota; the argument is
	''' overwritten with the table name, so the caller's variable changes too.
	''' </summary>
	Private Function F_NonImponibile(ByRef nome As String) As Decimal
		Dim rrtb99 As New ADODB.Recordset
		F_NonImponibile = 0
		nome = "NotaDettaglio"
		Dim sql As String
		sql = "SELECT "
		sql = sql & " SUM(" & nome & ".PrezzoUnitario) AS Importo"
		sql = sql & " FROM         "
		sql = sql & " " & nome & " "
		sql = sql & "  where "
		sql = sql & " NotaDettaglio.idNota = " & Id_Nota
		rrtb99.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' The aggregate yields a single row, so the loop runs once; a NULL sum (no detail rows) is
		' skipped and the result stays 0. Two rows of 100 and -20 give 80.
		Do While Not rrtb99.EOF
			If Not IsNothing.IsNt(rrtb99.Fields("Importo").Value) Then
				F_NonImponibile = F_NonImponibile + rrtb99.Fields("Importo").Value
			End If
			rrtb99.MoveNext()
		Loop
		rrtb99.Close()
	End Function

	''' <summary>
	''' Checks note type, date, customer and account in that order, focuses the first missing one
	''' and returns False; True only when every check passes.
	''' </summary>
	Private Function Controlla() As Boolean
		Controlla = False
		If IsNothing.IsNt(tipoiva) Then
			Combo4.Focus()
			Exit Function
		End If
		If Not IsDate(Data.Text) Then
			Data.Focus()
			Exit Function
		End If
		If IsNothing.IsNt(C_Contatto) Then
			DataCombo2.Text = ""
			DataCombo2.Focus()
			Exit Function
		End If
		If Not IsDate(Data.Text) Then
			Data.Focus()
			Exit Function
		End If
		If IsNothing.IsNt(C_Conto) Then
			DataCombo2.Focus()
			Exit Function
		End If
		Controlla = True
	End Function

	''' <summary>
	''' Stores the chosen branch id and moves on to the account combo; an empty selection changes
	''' nothing.
	''' </summary>
	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
		If ComboSede.SelectedValue Is Nothing Then Exit Sub
		C_SedeT = ComboSede.SelectedValue
		ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
		DCBItem.Focus()
	End Sub

	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
		Dim CheckClng As Boolean
		' When no branch is set yet, entering the combo defaults it to branch 1 and shows that
		' branch's city.
		CheckClng = IsNothing.IsNt(C_SedeT)
		If CheckClng Then
			C_SedeT = 1
		End If
		CheckClng = Not IsNothing.IsNt(C_SedeT)
		If CheckClng Then
			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeT)
		End If
		With ComboSede
			.SelectionStart = 0
			.SelectionLength = Len(ComboSede.Text)
		End With
	End Sub

	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		Dim CheckClng As Boolean
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Enter or Tab (ASCII 13 or 9) re-displays the stored branch's city and moves to the
		' account, but only when a branch is set.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			CheckClng = Not IsNothing.IsNt(C_SedeT)
			If CheckClng Then
				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeT)
				DCBItem.Focus()
			End If
		End If
	End Sub

	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        With DcProgetto
            .SelectionStart = 0
            .SelectionLength = Len(DcProgetto.Text)
        End With
    End Sub

    ''' <summary>
    ''' Stores the project chosen from the list and decides whether its branch comes from the
    ''' project or from the user.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        Dim CheckClng As Boolean
        CheckClng = (DcProgetto.SelectedValue Is Nothing)
        If CheckClng Then
            Exit Sub
        End If
        C_Progetto = CDbl(DcProgetto.SelectedValue)
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        ' Projects with an id above 10000001 take their branch from Sede_progetto and skip to the
        ' account; for example 10000005 fills the branch automatically, while 42 enables ComboSede
        ' for a manual choice.
        CheckClng = Not IsNothing.IsNt(C_Progetto) And C_Progetto > 10000001
        If CheckClng Then
            Cursor = Cursors.Default
            C_SedeT = Sede_progetto(C_Progetto)
            CheckClng = Not IsNothing.IsNt(C_SedeT)
            If CheckClng Then
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeT)
            End If
            DCBItem.Focus()
        Else
            CheckClng = Not IsNothing.IsNt(C_Progetto)
            If CheckClng Then
                ComboSede.Enabled = True
                ComboSede.Enabled = True
                ComboSede.Focus()
            End If
        End If
    End Sub

	''' <summary>
	''' Keyboard twin of the selection handler: with a project already stored, Enter/Tab applies the
	''' same id-above-10000001 rule to set the branch or send the user to ComboSede.
	''' </summary>
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		Dim CheckClng As Boolean
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Nothing happens while no project has been picked.
			CheckClng = IsNothing.IsNt(C_Progetto)
			If CheckClng Then Exit Sub
			CheckClng = Not IsNothing.IsNt(C_Progetto) And C_Progetto > 10000001
			If CheckClng Then
				Cursor = Cursors.Default
				C_SedeT = Sede_progetto(C_Progetto)
				C_SedeT = Sede_progetto(C_Progetto)
				CheckClng = Not IsNothing.IsNt(C_SedeT)
				If CheckClng Then
					ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeT)
				End If
				DCBItem.Focus()
			Else
				ComboSede.Enabled = True
				ComboSede.Enabled = True
				ComboSede.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' Leaving the project combo rebuilds the account list for the current selection.
	''' </summary>
	Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
		CaricaConti()
	End Sub

	Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
		If DCBItem.SelectedValue Is Nothing Then Exit Sub
		c_conto1 = DCBItem.SelectedValue
		DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
		' An account id of 0 keeps focus on the account combo; any other value moves on to the
		' amount.
		If c_conto1 = 0 Then
			DCBItem.Focus()
			Exit Sub
		End If
		PrezzoUnitario.Focus()
	End Sub

	Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
		' A failed lookup of the account name is ignored, leaving the current text in place before
		' it is selected.
		On Error Resume Next
		If Not IsNothing.IsNt(c_conto1) Then DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' +contoreport as nomeconto", "idconto", c_conto1)
		With DCBItem
            .SelectionStart = 0
            .SelectionLength = Len(DCBItem.Text)
        End With
    End Sub

    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter/Tab leaves the account combo only once an account id is stored.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If c_conto1 = 0 Then
                DCBItem.Focus()
                Exit Sub
            End If
            PrezzoUnitario.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Checks date, customer and branch, asks for confirmation, then runs the posting steps in a
    ''' fixed order: ledger rows, note tables, print tables, description, report.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim Kl As Double
        Dim ct As Short
        Dim Cm As Short
        If IsNothing.IsNt(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_Contatto) Then
            DataCombo2.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_SedeT) Then
            ComboSede.Focus()
            Exit Sub
        End If
        ' Closing open recordsets first keeps the shared rrcd objects free for the update routines
        ' that reopen them.
        If IsNothing.IsNt(C_Contatto) Then Exit Sub
        Close_rrcd()
        If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ' Until posting starts, any error jumps to the exit block, which resets the shared ids and
        ' closes the form without writing.
        On Error GoTo UscitaSenzaModifiche
        Err.Clear()
        ' The first dialog gates the whole update; Cancel falls through to the exit block, so the
        ' form closes with nothing posted.
        Dim msg As DialogResult = CommonDialog1.ShowDialog
        If msg = DialogResult.OK Then
            If Not IsNothing.IsNt(Err) Then Exit Sub
            ' From here on an error shows its message and Resume Next continues with the following
            ' step, so the later steps still run after a failed one.
            On Error GoTo UscitaModifiche
            Aggiorna_Iva()
            Aggiorna_Archivi()
            Close_rrcd()
            Apri_SCTemp()
            Close_rrcd()
            CreaStampaNota()
            CreaNotaDescrizione(C_IdNota, CDate(Data.Text), CDec(PrezzoUnitario.Text), 0, NumeroNota.Text)
            ' Choice of report by note type: "V" prints the "Nota" report, any other type prints
            ' "Accredito"; the second pass below uses mode 2 with "Nota" or "AccreditoNota".
            If tipoiva = "V" Then
                AccessReportFatture(Percorso_db, "Nota", 0)
            Else
                AccessReportFatture(Percorso_db, "Accredito", 0)
            End If
            On Error GoTo UscitaSenzaModifiche
            Err.Clear()
            ' The second dialog is optional: OK runs the mode-2 report and disables Command1,
            ' Cancel skips it, and both end at the exit block below.
            Dim msg2 As DialogResult = CommonDialog1.ShowDialog
            If msg2 = DialogResult.OK Then
                If Not IsNothing.IsNt(Err) Then Exit Sub
                On Error GoTo UscitaModifiche
                If tipoiva = "V" Then
                    AccessReportFatture(Percorso_db, "Nota", 2)
                Else
                    AccessReportFatture(Percorso_db, "AccreditoNota", 2)
                End If
                Command1.Enabled = False
            End If
        End If
' Reached by falling through after posting, by Cancel or by an early error; clearing
' N_transizione, Sede_Passaggio and Id_Nota stops the next form from reusing this note's keys.
UscitaSenzaModifiche:
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Nota = 0
        Me.Close()
        Exit Sub
' Error handler for the posting phase: it reports the error and resumes at the next statement.
UscitaModifiche:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter/Tab moves on to the payment combo only after a customer has been chosen; otherwise
        ' focus stays put.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNothing.IsNt(C_Contatto) Then
                DataCombo3.Focus()
            Else
            End If
        End If
    End Sub

    Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
        With DataCombo3
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Stores the payment term id and moves to the description field.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        C_Pagamento = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        Articolo.Focus()
    End Sub

    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then Articolo.Focus()
    End Sub

    Private Sub Articolo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Articolo.Enter
        With Articolo
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Down or F3 with no modifier strips tab characters from the description and, if any text
    ''' remains, moves to the project combo.
    ''' </summary>
    Private Sub Articolo_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Articolo.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier flags sit above the low 16 bits of KeyData, so dividing by &H10000 isolates
        ' them: Shift+Down gives 1 and is ignored, plain Down gives 0.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If (KeyCode = System.Windows.Forms.Keys.Down Or KeyCode = System.Windows.Forms.Keys.F3) And (Shift = 0) Then
            Articolo.Text = Replace(Articolo.Text, vbTab, "")
            If Not IsNothing.IsNt(Articolo.Text) Then
                DcProgetto.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Finds or creates the contatorend row for the year of Data, stores Data as its iddate and
    ''' copies that date into Data_definitiva; errors are ignored.
    ''' </summary>
    Private Sub MemorizzaData()
        Dim ok As Boolean
        On Error Resume Next
        If Not IsNothing.IsNt(Data.Text) Then
            sql = " select * from contatorend where anno = " & Year(Data.Text)
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            With rrcd0
                If .EOF Then
                    ' A new year row is created on demand, described as "Note di Debito" followed
                    ' by the year.
                    .AddNew()
                    .Fields("anno").Value = Year(Data.Text)
                    .Fields("Descrizione").Value = "Note di Debito " & .Fields("anno").Value
                End If
                .Fields("iddate").Value = Data.Text
                Data_definitiva = DateSerial(Year(.Fields("iddate").Value), _
                            Month(.Fields("iddate").Value), Day(.Fields("iddate").Value))
                .Update()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the two ledger rows of transaction N_transizione: a customer row that carries the
    ''' amount on one side and a counter-entry row for c_conto1 on the opposite side.
    ''' </summary>
    Private Sub Aggiorna_Iva()
        Dim tmpstr As String
        Dim ok As Boolean
        Dim nametemp As String
        Dim N_Conto As Double ' conto se stesso
        Dim I_Conto As Double 'conto ignoto segnato nella registrazione precedente

        On Error Resume Next
        'aggiornamento
        TblInput = "delete from partitadoppia"
        TblInput = TblInput & " where"
        TblInput = TblInput & " idcontatto > 0 and numerotransazione =" & N_transizione
        EseguiSqlComm(TblInput)

        TblInput = "select *  from partitadoppia"
        TblInput = TblInput & " where"
        TblInput = TblInput & " numerotransazione =" & N_transizione
        TblInput = TblInput & " and idsede =" & Sede_Passaggio

        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' A remaining row of the transaction is reused as the customer row; only when none exists
        ' is a new one added.
        If rrcd1.EOF Then
            rrcd1.AddNew()
        End If
        If tipoiva = "V" Then
            rrcd1.Fields("description").Value = "Nota N. " & NumeroNota.Text
            rrcd1.Fields("description").Value = rrcd1.Fields("description").Value & " " & Mid(DataCombo2.Text, 1, 40)
        Else
            rrcd1.Fields("description").Value = "Nota di Storno N. " & NumeroNota.Text
            rrcd1.Fields("description").Value = rrcd1.Fields("description").Value & " " & Mid(DataCombo2.Text, 1, 40)
        End If
        rrcd1.Fields("idContatto").Value = C_Contatto
        ' The customer's ledger account is derived from the contact via IdContoRiLeggi, and its
        ' group from that account via Conto_Collegato.
        rrcd1.Fields("idconto").Value = IdContoRiLeggi(rrcd1.Fields("idContatto").Value)
        rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
        ' For V, AR, RA and VD the customer amount goes to eurodepositi, otherwise to
        ' europrelievi; the counter row below uses the other column, so with V and 100 the
        ' customer row gets 100 in deposits and the counter row 100 in withdrawals.
        If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "RA" Or tipoiva = "VD" Then
            rrcd1.Fields("ImportoDepositi").Value = 0
            rrcd1.Fields("eurodepositi").Value = PrezzoUnitario.Text
            rrcd1.Fields("ImportoPrelievi").Value = 0
            rrcd1.Fields("europrelievi").Value = 0
        Else
            rrcd1.Fields("ImportoPrelievi").Value = 0
            rrcd1.Fields("europrelievi").Value = PrezzoUnitario.Text
            rrcd1.Fields("ImportoDepositi").Value = 0
            rrcd1.Fields("eurodepositi").Value = 0
        End If

        ' Sign normalisation: a negative amount moves to the opposite column as a positive value.
        ' For example, -50 in eurodepositi becomes 50 in europrelievi with eurodepositi set to 0.
        If rrcd1.Fields("europrelievi").Value < 0 Then
            rrcd1.Fields("eurodepositi").Value = rrcd1.Fields("europrelievi").Value * -1
            rrcd1.Fields("europrelievi").Value = 0
        End If
        If rrcd1.Fields("eurodepositi").Value < 0 Then
            rrcd1.Fields("europrelievi").Value = rrcd1.Fields("eurodepositi").Value * -1
            rrcd1.Fields("eurodepositi").Value = 0
        End If
        If rrcd1.Fields("ImportoPrelievi").Value < 0 Then
            rrcd1.Fields("ImportoDepositi").Value = rrcd1.Fields("ImportoPrelievi").Value * -1
            rrcd1.Fields("ImportoPrelievi").Value = 0
        End If
        If rrcd1.Fields("ImportoDepositi").Value < 0 Then
            rrcd1.Fields("ImportoPrelievi").Value = rrcd1.Fields("ImportoDepositi").Value * -1
            rrcd1.Fields("ImportoDepositi").Value = 0
        End If
        rrcd1.Fields("dataTransazione").Value = Data.Text
        rrcd1.Fields("DataReport").Value = Data.Text
        rrcd1.Fields("Aliquota").Value = 0
        rrcd1.Fields("QuotaDeduzione").Value = 0
        rrcd1.Fields("IDPagamento").Value = C_Pagamento
        rrcd1.Fields("Spunta").Value = 0
        rrcd1.Fields("Correzione").Value = 0
        rrcd1.Fields("definito").Value = 0
        ' idprogetto follows the account's linked project, while idprogettorendiconto keeps the
        ' project chosen on the form.
        rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)
        rrcd1.Fields("idprogettorendiconto").Value = C_Progetto

        ' Currency id 1001 with exchange rate 1 are written as fixed values on both rows.
        rrcd1.Fields("IdValuta").Value = 1001
        rrcd1.Fields("idsede").Value = Sede_Passaggio
        rrcd1.Fields("idsedecompetenza").Value = C_SedeT
        rrcd1.Fields("idsedeamm").Value = C_SedeT

        rrcd1.Fields("TassoCambio").Value = 1
        rrcd1.Fields("numerotransazione").Value = N_transizione
        rrcd1.Fields("tipoiva").Value = tipoiva
        rrcd1.Fields("DataFattura").Value = Data.Text
        rrcd1.Fields("TraIva").Value = 1
        rrcd1.Fields("NumeroFattura").Value = NumeroNota.Text
        rrcd1.Update()

        'cliente conto ignoto
        rrcd1.Fields("tipoiva").Value = ""
        rrcd1.Fields("TraIva").Value = 0
        rrcd1.Fields("NumeroFattura").Value = 0
        rrcd1.Update()

        'conti collegati
        rrcd1.AddNew()
        ' Only V and VR get a description on the counter row; for other types the field is left as
        ' the new row starts.
        If tipoiva = "V" Then
            rrcd1.Fields("description").Value = "Nota N. " & NumeroNota.Text
            rrcd1.Fields("description").Value = rrcd1.Fields("description").Value & " " & Mid(DataCombo2.Text, 1, 40)
        End If
        If tipoiva = "VR" Then
            rrcd1.Fields("description").Value = "Accr.N. " & NumeroNota.Text
            rrcd1.Fields("description").Value = rrcd1.Fields("description").Value & " " & Mid(DataCombo2.Text, 1, 40)
        End If
        rrcd1.Fields("idconto").Value = c_conto1
        rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
        rrcd1.Fields("idContatto").Value = 0
        If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "RA" Or tipoiva = "VD" Then
            rrcd1.Fields("ImportoDepositi").Value = 0
            rrcd1.Fields("eurodepositi").Value = 0
            rrcd1.Fields("ImportoPrelievi").Value = 0
            ' The counter amount is rounded to two decimals, while the customer row stores the
            ' amount text as typed.
            rrcd1.Fields("europrelievi").Value = Math.Round(CDbl(PrezzoUnitario.Text), 2)
        Else
            rrcd1.Fields("ImportoPrelievi").Value = 0
            rrcd1.Fields("europrelievi").Value = 0
            rrcd1.Fields("ImportoDepositi").Value = 0
            rrcd1.Fields("eurodepositi").Value = Math.Round(CDbl(PrezzoUnitario.Text), 2)
        End If
        If rrcd1.Fields("europrelievi").Value < 0 Then
            rrcd1.Fields("eurodepositi").Value = rrcd1.Fields("europrelievi").Value * -1
            rrcd1.Fields("europrelievi").Value = 0
        End If
        If rrcd1.Fields("eurodepositi").Value < 0 Then
            rrcd1.Fields("europrelievi").Value = rrcd1.Fields("eurodepositi").Value * -1
            rrcd1.Fields("eurodepositi").Value = 0
        End If
        If rrcd1.Fields("ImportoPrelievi").Value < 0 Then
            rrcd1.Fields("ImportoDepositi").Value = rrcd1.Fields("ImportoPrelievi").Value * -1
            rrcd1.Fields("ImportoPrelievi").Value = 0
        End If
        If rrcd1.Fields("ImportoDepositi").Value < 0 Then
            rrcd1.Fields("ImportoPrelievi").Value = rrcd1.Fields("ImportoDepositi").Value * -1
            rrcd1.Fields("ImportoDepositi").Value = 0
        End If
        rrcd1.Fields("DataFattura").Value = Data.Text
        rrcd1.Fields("DataReport").Value = Data.Text
        rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)
        rrcd1.Fields("idprogettorendiconto").Value = C_Progetto
        rrcd1.Fields("idsede").Value = Sede_Passaggio
        rrcd1.Fields("idsedecompetenza").Value = C_SedeT
        rrcd1.Fields("idsedeamm").Value = C_SedeT

        rrcd1.Fields("TassoCambio").Value = 1
        rrcd1.Fields("Spunta").Value = 0
        rrcd1.Fields("Correzione").Value = 0
        rrcd1.Fields("definito").Value = 0
        rrcd1.Fields("numerotransazione").Value = N_transizione
        rrcd1.Fields("IdValuta").Value = 1001
        rrcd1.Fields("dataTransazione").Value = Data.Text
        rrcd1.Fields("IDPagamento").Value = C_Pagamento
        rrcd1.Update()
        On Error Resume Next
        rrcd1.Close()
        'limportante e' di chiamare le scadenze dopo l'aggironamento in modo da allineare
        'i valori
        AggiornaScadenziari(N_transizione, Sede_Passaggio, False)
        ' Recording the date happens last, after the scheduling refresh, through MemorizzaData.
        MemorizzaData()
        Close_rrcd()
        Exit Sub
UscitaMemorizzaFattura:
        MsgBox(Err.Description)
        Resume Next
UscitaErrore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Rewrites the three note tables keyed by Id_Nota (header, description, detail), adding each
    ''' row when it is missing and otherwise updating the first match.
    ''' </summary>
    Private Sub Aggiorna_Archivi()
        On Error GoTo uscitaerrore
        rrcd1.Open("select * from NotaIntestazione where idnota =" & Id_Nota, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        With rrcd1
            If .EOF Then
                .AddNew()
                .Fields("idnota").Value = Id_Nota
            End If
            ' C_IdNota is filled here because Command1_Click passes it to CreaNotaDescrizione
            ' right after this routine.
            C_IdNota = Id_Nota
            .Fields("idContatto").Value = C_Contatto
            ' The stored company name comes from F_RagioneSociale for the contact, not from the
            ' text shown in DataCombo2.
            .Fields("nomesocietà").Value = F_RagioneSociale(.Fields("idContatto").Value)
            .Fields("indirizzo").Value = Indirizzo.Text
            .Fields("città").Value = DataCombo5.Text
            .Fields("statooprovincia").Value = statooprovincia.Text
            .Fields("cap").Value = Cap.Text
            .Fields("IdStato").Value = C_Stato
            .Fields("IDPagamento").Value = C_Pagamento
            .Fields("IdBanca").Value = 0
            .Fields("numerotransazione").Value = N_transizione
            .Fields("IdAttivita").Value = 0
            .Fields("dataTransazione").Value = Data.Text
            .Fields("TassoCambio").Value = 1
            .Fields("IdValuta").Value = 1001
            .Fields("idconto").Value = IdContoRiLeggi(.Fields("idContatto").Value)
            .Fields("ImportoNota").Value = PrezzoUnitario.Text
            .Fields("NumeroNota").Value = NumeroNota.Text
            .Fields("DataNota").Value = Data.Text
            .Update()
        End With
        rrcd1.Close()
        On Error GoTo uscitaerrore
        rrcd1.Open("select * from NotaDescrizone where idnota =" & Id_Nota, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        With rrcd1
            ' The Do/Exit Do wrapper runs exactly once, so only the first description row of the
            ' note is written.
            Do
                If .EOF Then
                    .AddNew()
                    .Fields("idnota").Value = Id_Nota
                End If
                .Fields("Descrizione").Value = Trim(Articolo.Text)
                .Update()
                .Close()
                Exit Do
            Loop
        End With
        ' Errors on the detail row are ignored instead of being reported like those above.
        On Error Resume Next
        TblInput = "select * from "
        TblInput = TblInput & " Notadettaglio  "
        TblInput = TblInput & " where "
        TblInput = TblInput & " idNota = " & Id_Nota
        With rrcd1
            .Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Only the first detail row is rewritten with branch, project, account and amount; any
            ' further rows of the note stay as they were.
            If .EOF Then
                .AddNew()
                .Fields("idnota").Value = Id_Nota
            End If
            .Fields("idsede").Value = C_SedeT
            .Fields("idprogetto").Value = C_Progetto
            .Fields("idconto").Value = c_conto1
            .Fields("PrezzoUnitario").Value = PrezzoUnitario.Text
            .Update()
            .Close()
        End With
        Close_rrcd()
        Exit Sub
uscitaerrore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Saves the current detail line; Errore stays True on every early exit and becomes False only
    ''' after the row is written.
    ''' </summary>
    Private Sub Salvataggio_Contropartite()
        Dim Stringa As String
        Dim appoggio As String
        Dim prova As Double
        Dim Prog As Double
        Dim par As Object
        Errore = True
        On Error Resume Next
        ' Each required field is checked in turn; the first one that is missing gets focus and the
        ' save stops.
        If IsNothing.IsNt(tipoiva) Then
            Call Combo4.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_Progetto) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_SedeT) Then
            ComboSede.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(c_conto1) Then
            DCBItem.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Articolo.Text) Then
            Articolo.Focus()
            Exit Sub
        End If
        If Not IsDate(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataCombo1.Text) Then
            DataCombo1.Focus()
            Exit Sub
        End If
        If Not IsDate(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If Not IsNumeric(PrezzoUnitario.Text) Then
            PrezzoUnitario.Focus()
            Exit Sub
        End If
        NomeTemp = "tempdettaglioNota" & NomePc
        ' The description is cut to 3000 characters, so a 3500-character text keeps only its first
        ' 3000.
        If Len(Articolo.Text) > 3000 Then
            Articolo.Text = Mid(Articolo.Text, 1, 3000)
        End If
        ' With N_riga 0 a new NotaDettaglio row is added with both ids at 0; otherwise the row
        ' whose idAutonumber equals N_riga is edited.
        If IsNothing.IsNt(N_riga) Then
            sql = "select * from NotaDettaglio"
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            rrcd1.AddNew()
            rrcd1.Fields("IdNotaDettaglio").Value = 0
            rrcd1.Fields("idnota").Value = 0
        Else
            sql = "select * from NotaDettaglio where idAutonumber=" & N_riga
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            rrcd1.MoveFirst()
        End If
        rrcd1.Fields("PrezzoUnitario").Value = PrezzoUnitario.Text

        rrcd1.Fields("TassoCambio").Value = 1
        rrcd1.Fields("idprogetto").Value = C_Progetto
        rrcd1.Fields("idsede").Value = C_SedeT
        rrcd1.Fields("idconto").Value = c_conto1
        rrcd1.Update()
        Close_rrcd()
        Errore = False
    End Sub

    ''' <summary>
    ''' Clears the detail-line state; because N_riga becomes 0, the next Salvataggio_Contropartite
    ''' call adds a new row.
    ''' </summary>
    Private Sub Azzera_Riga()
        On Error Resume Next
        PrezzoUnitario.Text = FormatNumber(0, 2)
        N_riga = 0
        C_Progetto = 0
        C_SedeT = 0
        c_conto1 = 0
        DcProgetto.Text = ""
        ComboSede.Text = ""
        DCBItem.Text = ""
    End Sub

    ''' <summary>
    ''' Closes the form without writing anything, after releasing the shared recordsets.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Close_rrcd()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the chosen customer and moves to the payment terms.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        C_Contatto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        If Not IsNothing.IsNt(C_Contatto) Then
            DataCombo3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Loads a stored note into the form: first the detail row, then the header with the contact's
    ''' account settings, and finally the description text.
    ''' </summary>
    Private Sub Visualizza_Intestazione()
        TblInput = "select * from "
        TblInput = TblInput & " Notadettaglio  "
        TblInput = TblInput & " where "
        TblInput = TblInput & " idNota = " & Id_Nota
        On Error Resume Next
        With rrcd1
            .Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Branch and project read from the detail row are overwritten below by the header's
            ' idsedecompetenza and idprogettorendiconto when those are present.
            C_SedeT = rrcd1.Fields("idsede").Value

            C_Progetto = rrcd1.Fields("idprogetto").Value
            c_conto1 = rrcd1.Fields("idconto").Value
            PrezzoUnitario.Text = FormatNumber(.Fields("PrezzoUnitario").Value, 2)
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' +contoreport as nomeconto", "idconto", c_conto1)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeT)
            DcProgetto.Text = CaricaValore("progetti", "Titolobreve", "id", C_Progetto)
            .Close()
        End With
        TblInput = "select * from "
        TblInput = TblInput & " NotaIntestazione  "
        TblInput = TblInput & " where "
        TblInput = TblInput & " idNota = " & Id_Nota
        ' Under Resume Next a missing header row or field leaves the earlier values in place
        ' instead of stopping the load.
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        With rrcd1
            .MoveFirst()
            C_Pagamento = .Fields("IDPagamento").Value
            C_Contatto = .Fields("idContatto").Value
            If Not IsNothing.IsNt(C_Contatto) Then
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " & _
                " tipoanagrafica.IDConto, " & _
                " tipoanagrafica.idconto1, " & _
                " contatti.IdContatto " & _
                " FROM contatti" & _
                " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & _
                " where idcontatto = " & C_Contatto & ";"

                ' Looks up the account pair of the contact's registry type; the header's idconto
                ' assigned below then replaces C_Conto.
                rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                C_Conto = rrcd21.Fields("idconto").Value
                C_IdGruppo = rrcd21.Fields("idconto1").Value
                rrcd21.Close()
            End If
            On Error Resume Next
            DataCombo2.Text = .Fields("nomesocietà").Value
            Indirizzo.Text = .Fields("indirizzo").Value
            DataCombo5.Text = .Fields("città").Value
            statooprovincia.Text = .Fields("statooprovincia").Value
            Cap.Text = .Fields("cap").Value
            C_Stato = .Fields("IdStato").Value
            Data.Text = .Fields("dataTransazione").Value
            C_Conto = .Fields("idconto").Value
            C_Progetto = .Fields("idprogettorendiconto").Value
            Id_SedeGlobale = 1
            tipoiva = "V"
            ' The note type follows the last digit of the note id: 1532 gives "VR", 1531 keeps
            ' "V".
            If Strings.Right(.Fields("idnota").Value, 1) = 2 Then tipoiva = "VR"
            NumeroNota.Text = .Fields("NumeroNota").Value
            ' DataNota replaces the transaction date shown a few lines above, so the note date is
            ' what the user sees.
            Data.Text = .Fields("DataNota").Value
            C_SedeT = .Fields("idsedecompetenza").Value
            N_rigaIntestazione = .Fields("IdAutonumber").Value
        End With
        rrcd1.Close()
        If Not IsNothing.IsNt(C_Pagamento) Then
            DataCombo3.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            DataCombo1.Text = CaricaValore("stati", "descstato", "idstato", C_Stato)
        End If
        Close_rrcd()
        If Not IsNothing.IsNt(C_SedeT) Then
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeT)
        End If
        If Not IsNothing.IsNt(tipoiva) Then
            If tipoiva = "V" Then
                Combo4.Text = "V - Vendite"
            Else
                Combo4.Text = "VR - Accredito"
            End If
        End If
        ' Visualizza l'articolo
        sql = " select * from NotaDescrizone"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & " idNota = " & Id_Nota
        ' The description is shown only when a NotaDescrizone row exists; otherwise Articolo keeps
        ' its text.
        With rrcd0
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then

                Articolo.Text = .Fields("Descrizione").Value

            End If
            .Close()
        End With

    End Sub

    ''' <summary>
    ''' F9 without Shift clears the customer and Id_Fornitore, opens the "anagrafica" form and hides
    ''' this one.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            Cursor = Cursors.AppStarting
            C_Contatto = 0
            Id_Fornitore = 0
            TreatForms.LoadForm("anagrafica", True)
            Me.Hide()
            Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' The customer cannot be chosen before a valid date that DataDefinitivaLeggi accepts;
    ''' otherwise focus goes back to the date.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        Dim CheckClng As Boolean
        If Not IsDate(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        CheckClng = DataDefinitivaLeggi(CDate(Data.Text))
        If Not CheckClng Then
            Data.Focus()
            Exit Sub
        End If
        CheckClng = Not IsNothing.IsNt(C_Contatto)
        If CheckClng Then
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        With DataCombo2
            .SelectionStart = 0
            .SelectionLength = Len(DataCombo2.Text)
        End With
    End Sub

    ''' <summary>
    ''' Leaving the customer fills the address fields, then takes the contact's own payment term or,
    ''' when it has none, the default from F_PagStandard.
    ''' </summary>
    Private Sub DataCombo2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Leave
        Dim CheckClng As Boolean
        CheckClng = Not IsNothing.IsNt(C_Contatto)
        If CheckClng Then
            Close_rrcd()
            Visualizza_Indirizzi()
            CheckClng = Not IsNothing.IsNt(C_Contatto)
            If CheckClng Then
                CheckClng = Not IsNothing.IsNt(CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto))
                If CheckClng Then
                    C_Pagamento = CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto)
                Else
                    C_Pagamento = F_PagStandard()
                End If
                DataCombo3.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opening defaults: note type "V", the stored definitive date for the year, the temporary
    ''' table and a focused date field.
    ''' </summary>
    Private Sub Carica_Apertura()
        tipoiva = "V"
        Leggi_Data_Definitiva()
        Close_rrcd()
        Apri_SCTemp()
        On Error Resume Next
        Data.Enabled = True
        On Error Resume Next
        Data.Focus()
    End Sub

    ''' <summary>
    ''' Reads iddate for the year of Data into Data_definitiva; with no date, or no row for that
    ''' year, Data_definitiva stays unchanged.
    ''' </summary>
    Private Sub Leggi_Data_Definitiva()
        If Not IsNothing.IsNt(Data.Text) Then
            sql = " select * from contatorend where anno = " & Year(Data.Text)
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                rrcd0.MoveFirst()
                Data_definitiva = DateSerial(Year(rrcd0.Fields("iddate").Value), _
                Month(rrcd0.Fields("iddate").Value), Day(rrcd0.Fields("iddate").Value))
            End If
            rrcd0.Close()
        End If
    End Sub

    ''' <summary>
    ''' Load order: labels, temporary and print tables, lookup lists, defaults, then
    ''' Visualizza_Intestazione, which overwrites the defaults with the stored note.
    ''' </summary>
    Private Sub I_Nota_Modifica_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormI_Nota_Modifica()
        CreaTempDettaglioNota()
        CreaStampaNota()
        NomeTemp = "TempDettaglioNota" & NomePc
        If Not IsNothing.IsNt(C_SedeT) Then ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeT)
        tipoiva = "V"
        ' This value is replaced by "V" below, and the type finally shown comes from
        ' Visualizza_Intestazione and VariabiliComuni.C_TipoIva.
        If Strings.Right(Id_Nota, 1) = 2 Then tipoiva = "VR"
        ' The customer list leaves out contacts whose idtipoanagrafica lies between 14 and 16
        ' inclusive.
        CaricaCB(DataCombo2, "SELECT IdContatto, NomeSocietà, Città,idgruppo,idpagamento,idgruppo From contatti where not idtipoanagrafica between 14 and 16 ORDER BY NomeSocietà, Città", "nomesocietà", "idcontatto")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(DataCombo3, "SELECT Idpagamento, Descrizione From condizionipagamento ORDER BY  Descrizione", "descrizione", "idpagamento")
        With Combo4
            .Items.Clear()
            .Items.Add(" V  - Vendite")
            .Items.Add(" VR - Reso su Vendite")
        End With
        tipoiva = "V"
        Combo4.Text = "V  - Vendite"
        Carica_Apertura()
        CaricaCB(DcProgetto, "SELECT ID, titolobreve From progetti   ORDER BY titolobreve", "TitoloBreve", "id")
        On Error Resume Next
        Visualizza_Intestazione()
        Leggi_Data_Definitiva()
        ' The shared C_TipoIva decides the Combo4 caption last, after the stored note has been
        ' loaded.
        If VariabiliComuni.C_TipoIva = "V" Then Combo4.Text = "V  - Vendite"
        If VariabiliComuni.C_TipoIva = "VR" Then Combo4.Text = "VR - Reso su Vendite"
        Apri_SCTemp()
        DataCombo2.Focus()
    End Sub

    ''' <summary>
    ''' Releases the shared recordsets and calls Back_Form when the form closes, whatever the
    ''' outcome.
    ''' </summary>
    Private Sub I_Nota_Modifica_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        Close_rrcd()
        Back_Form()
    End Sub

    ''' <summary>
    ''' Selects the whole amount so a new value replaces it.
    ''' </summary>
    Private Sub PrezzoUnitario_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PrezzoUnitario.Enter
        With PrezzoUnitario
        End With
        With PrezzoUnitario
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub

    ''' <summary>
    ''' Enter/Tab runs the amount through ControllaVirgola and reformats it with two decimals; an
    ''' empty field becomes 0 with two decimals.
    ''' </summary>
    Private Sub PrezzoUnitario_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles PrezzoUnitario.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Err.Clear()
            If Not IsNothing.IsNt(PrezzoUnitario.Text) Then
                ImportoConVirgola = PrezzoUnitario.Text
                ControllaVirgola(ImportoConVirgola)
                PrezzoUnitario.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                PrezzoUnitario.Text = FormatNumber(0, 2)
            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Fills address, city, province and country from the contact's record; a contact without a
    ''' state gets state 1 for all three state fields.
    ''' </summary>
    Private Sub Visualizza_Indirizzi()

        If IsNothing.IsNt(C_Contatto) Then Exit Sub
        Dim rs1 As ADODB.Recordset
        sql = "Select * from contatti where idcontatto = " & C_Contatto
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
        rs1 = New ADODB.Recordset
        If Not rrcd0.EOF Then
            On Error Resume Next
            With rrcd0
                On Error Resume Next
                Cap.Text = .Fields("cap").Value
                Indirizzo.Text = .Fields("indirizzo").Value
                If Not IsNothing.IsNt(.Fields("IdStato").Value) Then
                    C_Stato = .Fields("IdStato").Value
                    C_statoSpedizione = .Fields("IdStato").Value
                    C_statoAmministrazione = .Fields("IdStato").Value
                Else
                    C_Stato = 1
                    C_statoSpedizione = 1
                    C_statoAmministrazione = 1
                End If
                rs1.Open("Select * from stati where idstato=" & C_Stato, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rs1.EOF Then
                    ' The country name is shown only when the second column of the stati row is
                    ' not empty.
                    If Not IsNothing.IsNt(rs1.Fields(1).Value) Then
                        DataCombo1.Text = rs1.Fields("DescStato").Value
                    End If
                End If
                rs1.Close()
                DataCombo5.Text = .Fields("città").Value
                statooprovincia.Text = .Fields("statooprovincia").Value
            End With
        End If
        rrcd0.Close()

        If Not IsNothing.IsNt(C_Pagamento) Then DataCombo3.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)

        ' The defaults are applied again after the contact read, so a failed read still leaves
        ' state 1 and its description.
        If IsNothing.IsNt(C_Stato) Then C_Stato = 1
        If IsNothing.IsNt(C_statoSpedizione) Then C_statoSpedizione = 1
        If IsNothing.IsNt(C_statoAmministrazione) Then C_statoAmministrazione = 1

        rs1.Open("Select * from stati where idstato=" & C_Stato, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs1.EOF Then
            If Not IsNothing.IsNt(rs1.Fields(1).Value) Then
                DataCombo1.Text = rs1.Fields("DescStato").Value
            End If
        End If
        rs1.Close()
    End Sub

    ''' <summary>
    ''' Sets the label captions from Id_LinguaClient: EN, ES, PO and FR have their own texts, and
    ''' any other code gets the Italian ones; a missing label is skipped.
    ''' </summary>
    Private Sub TraduciFormI_Nota_Modifica()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Date"
                Label10.Text = "Address"
                Label11.Text = "Country"
                Label12.Text = "Distr"
                Label15.Text = "Amount"
                Label18.Text = "Kind of Note"
                Label2.Text = "Book Keeping"
                Label20.Text = "Branch"
                Label21.Text = "Account"
                Label25.Text = "Description"
                Label27.Text = "Terms of Payment"
                Label4.Text = "Town"
                Label5.Text = "Debitor"
                Label6.Text = "ZIP Code"
                Label8.Text = "Print Debit Note"
                Label9.Text = "Project"
            Case "ES"
                Label1.Text = "Fecha"
                Label10.Text = "Dirección"
                Label11.Text = "Pays"
                Label12.Text = "Prov"
                Label15.Text = "Importe"
                Label18.Text = "Tipo Nota"
                Label2.Text = "Contabilidad"
                Label20.Text = "Rama"
                Label21.Text = "Cuenta"
                Label25.Text = "Descripción"
                Label27.Text = "Forma de pago"
                Label4.Text = "Ciudad"
                Label5.Text = "Cliente"
                Label6.Text = "C.A.P."
                Label8.Text = "Imprimir Nota de Débito"
                Label9.Text = "Proyecto"
            Case "PO"
                Label1.Text = "Data"
                Label10.Text = "Endereço"
                Label11.Text = "Paìs"
                Label12.Text = "Prov"
                Label15.Text = "Valor"
                Label18.Text = "Tipo Nota"
                Label2.Text = "Contabilidade"
                Label20.Text = "Filial"
                Label21.Text = "Conta"
                Label25.Text = "Descrição"
                Label27.Text = "Forma de Pagamento"
                Label4.Text = "Cidade"
                Label5.Text = "Cliente"
                Label6.Text = "C.E.P."
                Label8.Text = "Imprimir Nota de carga"
                Label9.Text = "Projeto"
            Case "FR"
                Label1.Text = "Date"
                Label10.Text = "Adresse"
                Label11.Text = "Pays"
                Label12.Text = "Prov"
                Label15.Text = "Montant"
                Label18.Text = "Type note"
                Label2.Text = "Comptabilité"
                Label20.Text = "Branche"
                Label21.Text = "Compte"
                Label25.Text = "Description"
                Label27.Text = "Modes de paie"
                Label4.Text = "Ville"
                Label5.Text = "Client"
                Label6.Text = "CODE P."
                Label8.Text = "Imprimer Note de frais"
                Label9.Text = "Projet"
            Case Else
                Label1.Text = "Data"
                Label10.Text = "Indirizzo"
                Label11.Text = "Stato"
                Label12.Text = "Prov"
                Label15.Text = "Importo"
                Label18.Text = "Tipo Nota"
                Label2.Text = "Prima Nota"
                Label20.Text = "Sede"
                Label21.Text = "Conto"
                Label25.Text = "Descrizione"
                Label27.Text = "Modalità pagamento"
                Label4.Text = "Città"
                Label5.Text = "Cliente"
                Label6.Text = "C.A.P."
                Label8.Text = "Stampa Nota di Addebito"
                Label9.Text = "Progetto"
        End Select
    End Sub
End Class
