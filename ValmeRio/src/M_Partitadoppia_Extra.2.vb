' Records single lines of a double-entry transaction, then lets the user list, reload and delete
' them. Entry follows a fixed focus chain: item (DcBItem), contact (DataCombo2), Description,
' Ref_Nr, currency (DCValute), an original-currency amount (Importodepositi or Importoprelievi),
' then its euro counterpart (Eurodepositi or Europrelievi). Pressing Enter on a euro field calls
' Salvataggio. When saldoeuro and saldo both read zero, the user is offered the Command1 handler;
' otherwise Prepara_inserimento clears the fields for the next line. Handlers share state through
' C_Conto, C_Contatto, C_IdGruppo, C_Valuta and C_descrizione, and several Enter handlers send
' focus back when an earlier step has not set its value.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Imports ADODB
Partial Friend Class M_Partitadoppia_Extra
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can bind to them; Ref_Nr is only reachable
    ''' after a description has been confirmed.
    ''' </summary>
    Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
	Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Label21 As System.Windows.Forms.Label
#End Region

	''' <summary>
	''' Index of the grid row that was double-clicked, saved before Visualizza runs.
	''' </summary>
	Dim PosDgv1 As Integer
	''' <summary>
	''' First visible grid row at the time of the double-click, kept together with PosDgv1.
	''' </summary>
	Dim PosStart1 As Integer

	''' <summary>
	''' Scratch text passed to ControllaVirgola before being formatted back into an amount box; each
	''' amount handler overwrites it.
	''' </summary>
	Dim ImportoConVirgola As String
	''' <summary>
	''' True only while DataGrid1_DoubleClick is running Visualizza, and reset to False right after.
	''' </summary>
	Dim Visualizzazione As Boolean
    ''' <summary>
    ''' Reset to zero by Prepara_inserimento at the start of each new line.
    ''' </summary>
    Dim N_riga As Double
    Dim Tuttibi As Integer
    ''' <summary>
    ''' Last non-empty description confirmed with Enter or Tab; Ref_Nr_Enter reads it to decide
    ''' whether the reference may be typed yet.
    ''' </summary>
    Dim C_descrizione As String
    ''' <summary>
    ''' After confirmation, deletes the transaction shown in the current grid row and refreshes the
    ''' form; a zero balance offers to finish through Command1, otherwise the entry fields are
    ''' reset.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
        If Not IsNt(DataGrid1.Rows.Count) Then
            Close_rrcd()
            ' The id comes from the first cell of the current row and is concatenated into the
            ' statement, so every PartitaDoppiaExtra row carrying that idtransazione is removed.
            sql = "delete from PartitaDoppiaExtra where idtransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
            EseguiSqlComm(sql)

            ' From here on, runtime errors skip to the next statement, so a failing refresh or a
            ' non-numeric balance text does not stop the handler.
            On Error Resume Next

            Ridimensiona()
            ' Option Strict Off converts the label texts to numbers here, so "0,00" compares equal
            ' to 0.
            If saldoeuro.Text = 0 And saldo.Text = 0 Then
                Risposta = MsgBox(S_SalvoPn, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                If Risposta = vbYes Then
                    Command1_Click(Command1, New System.EventArgs())
                    Exit Sub
                End If
            Else
                Prepara_inserimento()
            End If
            ' Also reached when the user declines the save prompt, so an emptied grid still resets
            ' the entry fields; in the non-zero branch this can reset them a second time.
            If IsNt(DataGrid1.Rows.Count) Then
                Prepara_inserimento()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Without an account the user is sent back to the item combo; otherwise the account's
    ''' idprogetto is loaded into C_Progetto and the description text is selected for overwriting.
    ''' </summary>
    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter

        If IsNt(C_Conto) Then
            DcBItem.Focus()
        Else

            TblInput = "select * from Conti where idconto = "
            TblInput += CStr(C_Conto)
            ' Opened before any error trap, so a failure in Open raises normally.
            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' If the query returns no row, MoveFirst and the field read fail silently and
            ' C_Progetto keeps its previous value.
            On Error Resume Next

            rrcd0.MoveFirst()

            C_Progetto = rrcd0.Fields("idprogetto").Value

            rrcd0.Close()

            With Description
                .Select(0, Len(Description.Text))
            End With
        End If

    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) moves on to Ref_Nr; empty text does not overwrite C_descrizione.
    ''' </summary>
    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Description.Text <> "" Then
                C_descrizione = Description.Text
            End If
            Ref_Nr.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen contact, derives its account with IdContoRiLeggi and that account's group
    ''' with Conto_Collegato, then reloads the item combo.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Contatto = DataCombo2.SelectedValue
        ' Shows the display text of the chosen item instead of whatever was typed.
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        If Not IsNt(C_Contatto) Then

            C_Conto = IdContoRiLeggi(C_Contatto)

            C_IdGruppo = Conto_Collegato(C_Conto)
            CaricaDcBItem()
            Close_rrcd()
            Description.Focus()

        Else
            DataCombo2.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Requires an account first; when both account and group are known, IdContoLeggi decides
    ''' whether a contact applies, and a False result clears the contact and skips straight to
    ''' Description.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If IsNt(C_Conto) Then
            DcBItem.Focus()
            Exit Sub
        End If

        If Not IsNt(C_Conto) And Not IsNt(C_IdGruppo) Then
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo

            If Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                C_Contatto = 0
                DataCombo2.Text = ""
                Description.Focus()
                Exit Sub
            End If

        Else
        End If
        With DataCombo2
            .Select(0, Len(DataCombo2.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter or Tab repeats the lookup of SelectionChangeCommitted for a contact already set, so
    ''' typing through the combo still resolves account and group.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Checking Option12 fires Option12_CheckedChanged only if it was unchecked, which
            ' clears the other options and reloads DcBItem.
            Option12.Checked = True  'setta ragione  a conto sociale

            If Not IsNt(C_Contatto) Then ' è il mastrino del contatto


                C_Conto = IdContoRiLeggi(C_Contatto)

                C_IdGruppo = Conto_Collegato(C_Conto)
                Close_rrcd()

                If Not IsNt(C_Conto) Then
                    CaricaDcBItem()
                End If
                Description.Focus()


            Else
                DataCombo2.Focus()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Loads the double-clicked row into the entry fields through Visualizza, with Option12 forced
    ''' on and the wait cursor shown meanwhile.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' Errors are skipped, so a missing current row leaves PosDgv1 unchanged instead of
        ' raising.
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        Me.Cursor = Cursors.AppStarting
        Option12.Checked = True
        Visualizzazione = True

        Visualizza()

        Me.Cursor = Cursors.Default
        DcBItem.Focus()
        Visualizzazione = False
    End Sub
    ''' <summary>
    ''' Stores the chosen currency, runs Correggi_Valuta and opens the deposit amount for input.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
        If Not IsNt(C_Valuta) Then
            Correggi_Valuta()
            Importodepositi.Enabled = True
            Importodepositi.Focus()
        End If

    End Sub
    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter

        Visualizza_Valuta()

        ' With no currency chosen yet, 1001 is used as the default and its description is read
        ' from the valute table.
        If IsNt(C_Valuta) Then C_Valuta = 1001
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        With DCValute
            .Select(0, Len(DCValute.Text))
        End With

    End Sub
    ''' <summary>
    ''' Only Enter (13) advances here; Tab does not, unlike the earlier fields.
    ''' </summary>
    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress

        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_Valuta) Then
                Correggi_Valuta()

                Importodepositi.Enabled = True
                Importodepositi.Focus()

            End If

        End If
    End Sub
    Private Sub Eurodepositi_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.DoubleClick

        ' Fills the euro deposit from Cambio, with two decimals and no leading zero for values
        ' below one, only when an original deposit exists and the currency id is above 1001.
        If Not IsNt(Importodepositi.Text) And C_Valuta > 1001 Then Eurodepositi.Text = FormatNumber(Cambio, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)

    End Sub
    ''' <summary>
    ''' Proposes the missing euro amount: an empty field with a negative euro balance gets its
    ''' opposite, e.g. saldoeuro "-150,00" gives 150.
    ''' </summary>
    Private Sub Eurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter

        If IsNt(Eurodepositi.Text) Then If saldoeuro.Text + 0 < 0 Then Eurodepositi.Text = saldoeuro.Text * (-1)
        ' A withdrawal in original currency zeroes this deposit field, and a deposit zeroes the
        ' euro withdrawal, so only one side carries a value.
        If Not IsNt(Importoprelievi.Text) Then Eurodepositi.Text = "0,00"
        If Not IsNt(Importodepositi.Text) Then Europrelievi.Text = "0,00"

        With Eurodepositi
            .Select(0, Len(Eurodepositi.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter normalises the amount; a positive deposit clears the euro withdrawal and saves the
    ''' line, while zero or a negative amount moves focus to the withdrawal field instead.
    ''' </summary>
    Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            If IsNumeric(Eurodepositi.Text) Then
                ImportoConVirgola = Eurodepositi.Text
                ControllaVirgola(ImportoConVirgola)
                Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
            Else

                Eurodepositi.Text = FormatNumber(0, 2)
            End If

            If Eurodepositi.Text > 0 Then
                Europrelievi.Text = 0
                ' Errore is cleared before Salvataggio and checked afterwards, so a True value
                ' left after the save skips all follow-up prompts.
                Errore = False
                Salvataggio()
                If Not Errore Then
                    ' Both balances at zero means the transaction is balanced, so the user may
                    ' finish it through Command1; otherwise the form is reset for another line.
                    If saldoeuro.Text = 0 And saldo.Text = 0 Then
                        Risposta = MsgBox(S_Salvo, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                        If Risposta = vbYes Then
                            Command1_Click(Command1, New System.EventArgs())
                        Else
                            Prepara_inserimento()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                        End If

                    Else
                        Prepara_inserimento()

                    End If

                Else
                End If
            Else
                Europrelievi.Enabled = True
                Europrelievi.Focus()
            End If
        Else
        End If
        ' KeyAscii is not changed in this handler, so the typed key always passes through.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Europrelievi_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Europrelievi.DoubleClick

        If Not IsNt(Importoprelievi.Text) And C_Valuta > 1001 Then Europrelievi.Text = FormatNumber(Cambio, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)

    End Sub
    ''' <summary>
    ''' Unlike the deposit handler, Enter here saves even when the withdrawal is zero or the text
    ''' was not numeric.
    ''' </summary>
    Private Sub Europrelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        If KeyAscii = 13 Then

            If IsNumeric(Europrelievi.Text) Then
                ImportoConVirgola = Europrelievi.Text
                ControllaVirgola(ImportoConVirgola)
                Europrelievi.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ' Non-numeric input becomes "0,00" and stays selected, but the save below still
                ' runs with that zero.
                Europrelievi.Text = FormatNumber(0, 2)
                With Europrelievi
                    .Select(0, Len(Europrelievi.Text))
                End With

                Europrelievi.Focus()

            End If

            ' A positive withdrawal zeroes the euro deposit so the saved line has one side only.
            If Europrelievi.Text > 0 Then Eurodepositi.Text = 0

            Errore = False
            Salvataggio()
            If Not Errore Then


                If saldoeuro.Text = 0 And saldo.Text = 0 Then
                    Risposta = MsgBox(S_Salvo, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                    If Risposta = vbYes Then
                        Command1_Click(Command1, New System.EventArgs())
                    Else
                        Prepara_inserimento()
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                    End If


                Else
                    ' Focus returns to the item combo to start the next line.
                    Prepara_inserimento()
                    DcBItem.Focus()
                End If
            Else
            End If

        Else
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Reloads the contact combo and clears every entry field and shared id; C_Valuta is left as it
    ''' was, so DCValute_Enter shows the last currency used.
    ''' </summary>
    Private Sub Azzera()

        DcBItem.Text = ""

        On Error Resume Next
        ' Each contact appears as company name and badge joined by a space, sorted by that same
        ' combined text.
        sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"

        sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

        On Error Resume Next
        Label5.Text = "Contatto"
        Description.Text = ""
        DataCombo2.Text = ""
        DCValute.Text = ""

        Ref_Nr.Text = ""

        ' Amounts are reset to the text "0,00" rather than emptied.
        Importodepositi.Text = "0,00"
        Importoprelievi.Text = "0,00"
        Eurodepositi.Text = "0,00"
        Europrelievi.Text = "0,00"

        C_Conto = 0
        C_descrizione = ""
        C_Contatto = 0
        C_IdGruppo = 0

        On Error Resume Next


    End Sub
    ''' <summary>
    ''' Leaving the field applies the same formatting as Enter but never saves; non-numeric text
    ''' becomes zero.
    ''' </summary>
    Private Sub Eurodepositi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Leave
        On Error Resume Next
        If IsNumeric(Eurodepositi.Text) Then
            ImportoConVirgola = Eurodepositi.Text
            ControllaVirgola(ImportoConVirgola)
            Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
        Else
            Eurodepositi.Text = FormatNumber(0, 2)
        End If

    End Sub
    ''' <summary>
    ''' Proposes the euro balance as withdrawal when the field is empty and saldoeuro is positive,
    ''' e.g. "200,00" gives 200,00.
    ''' </summary>
    Private Sub Europrelievi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Europrelievi.Enter

        If IsNt(Europrelievi.Text) Then If saldoeuro.Text + 0 > 0 Then Europrelievi.Text = saldoeuro.Text

        If Not IsNt(Importoprelievi.Text) Then Eurodepositi.Text = "0,00"
        If Not IsNt(Importodepositi.Text) Then Europrelievi.Text = "0,00"

        With Europrelievi
            .Select(0, Len(Europrelievi.Text))
        End With

    End Sub
    Private Sub Europrelievi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Europrelievi.Leave

        On Error Resume Next
        If IsNumeric(Europrelievi.Text) Then
            ImportoConVirgola = Europrelievi.Text
            ControllaVirgola(ImportoConVirgola)
            Europrelievi.Text = FormatNumber(ImportoConVirgola, 2)
        Else
            Europrelievi.Text = FormatNumber(0, 2)
        End If

    End Sub
    ''' <summary>
    ''' Keeps the grid 19 units narrower than the form and stretches Label21 across the top; the
    ''' height argument is ignored because BoundsSpecified leaves Height out.
    ''' </summary>
    Private Sub M_Partitadoppia_Extra_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        DataGrid1.Width = Me.Width - 19
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

    End Sub
    ''' <summary>
    ''' Enter formats the original deposit; a positive amount zeroes the withdrawal and moves to its
    ''' euro field, otherwise focus goes to the withdrawal amount.
    ''' </summary>
    Private Sub Importodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importodepositi.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then

            If IsNumeric(Importodepositi.Text) Then
                ImportoConVirgola = Importodepositi.Text
                ControllaVirgola(ImportoConVirgola)
                Importodepositi.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Importodepositi.Text = FormatNumber(0, 2)
            End If

            If Importodepositi.Text > 0 Then
                Importoprelievi.Text = 0
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()
            Else
                Importoprelievi.Enabled = True
                Importoprelievi.Focus()
            End If


        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Non-numeric text is left as typed here, unlike the euro fields, which fall back to zero.
    ''' </summary>
    Private Sub Importodepositi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importodepositi.Leave

        On Error Resume Next
        If IsNumeric(Importodepositi.Text) Then
            ImportoConVirgola = Importodepositi.Text
            ControllaVirgola(ImportoConVirgola)
            Importodepositi.Text = FormatNumber(ImportoConVirgola, 2)
        End If

    End Sub
    ''' <summary>
    ''' Enter formats the withdrawal; if a deposit already exists, focus goes to the euro deposit,
    ''' otherwise a positive withdrawal clears the deposit and moves to the euro withdrawal.
    ''' </summary>
    Private Sub Importoprelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importoprelievi.KeyPress


        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            If IsNumeric(Importoprelievi.Text) Then
                ImportoConVirgola = Importoprelievi.Text
                ControllaVirgola(ImportoConVirgola)
                Importoprelievi.Text = FormatNumber(ImportoConVirgola, 2)
            End If
            ' Catches text that was not numeric in the first place, setting it to zero.
            If Not IsNumeric(Importoprelievi.Text) Then Importoprelievi.Text = FormatNumber(0, 2)

            If Not IsNt(Importodepositi.Text) Then
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()
            Else
                ' A zero withdrawal with no deposit leaves focus where it is.
                If Importoprelievi.Text > 0 Then
                    Importodepositi.Text = "0,00"
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                Else
                End If
            End If
        Else

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Importoprelievi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importoprelievi.Leave
        On Error Resume Next

        If IsNumeric(Importoprelievi.Text) Then
            ImportoConVirgola = Importoprelievi.Text
            ControllaVirgola(ImportoConVirgola)
            Importoprelievi.Text = FormatNumber(ImportoConVirgola, 2)
        End If

    End Sub
    ''' <summary>
    ''' The three options are made exclusive by unchecking the others; those unchecks fire with
    ''' Checked False and do nothing, so the item combo is reloaded once per selection.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBItem()
        End If
    End Sub
    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged

        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            CaricaDcBItem()
        End If

    End Sub
    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged


        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            CaricaDcBItem()

        End If

    End Sub
    ''' <summary>
    ''' The reference can only be typed after a description has been confirmed; otherwise focus goes
    ''' back to Description.
    ''' </summary>
    Private Sub Ref_Nr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ref_Nr.Enter

        If IsNt(C_descrizione) Then 'solo vuoto

            Description.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab enables the currency combo and moves on to it.
    ''' </summary>
    Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            DCValute.Enabled = True
            DCValute.Focus()

        End If


        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Clears the form through Azzera, also resets N_riga, Tuttibi and Id_Badge, and puts focus on
    ''' the item combo, where each new line begins.
    ''' </summary>
    Private Sub Prepara_inserimento()


        Azzera()
        N_riga = 0
        C_Conto = 0
        C_IdGruppo = 0
        Tuttibi = 0

        Id_Badge = 0

        DcBItem.Focus()

    End Sub

End Class
