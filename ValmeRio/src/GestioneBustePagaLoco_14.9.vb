' Handles data entry for one pay-slip record on a Windows Forms form: Azzera clears the fields and
' reloads lookup captions from the current id variables, and Prepara_inserimento locks several
' fields for insertion. The ten charge boxes, Oneri0–4 each paired with OneriOng0–4, are confirmed
' with Enter. Each one validates and reformats its amount to two decimals, normalises
' EmolumentoNetto and calls Totale_busta to recompute totals. Focus then moves along the chain
' Oneri0, OneriOng0, Oneri1 … OneriOng4, jumping to DcBanca when the next Oneri box is disabled.
' Option10–12 act as a three-way choice that reloads DCBItem through CaricaDcBitem, and Ref_Nr is
' capped at 50 characters before focus passes to NrPr and then DcValuta.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class GestioneBustePagaLoco_14
	Inherits System.Windows.Forms.Form
	

    ''' <summary>
    ''' Readies the form for a new entry: DCBItem, CampoDes, Eurodepositi and Ref_Nr are disabled so
    ''' they cannot be edited, and DCProgetto gets a white background.
    ''' </summary>
    Private Sub Prepara_inserimento()
        DCBItem.Enabled = False
        CampoDes.Enabled = False
        Eurodepositi.Enabled = False
        Ref_Nr.Enabled = False
        ' &HFFFFFF is an OLE colour value (white), converted by ColorTranslator to the matching
        ' System.Drawing colour.
        DCProgetto.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
        ' The ten charge boxes are zeroed here only when C_Personalizza is set; otherwise they
        ' keep whatever they held.
        If C_Personalizza = True Then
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
    End Sub

    ''' <summary>
    ''' Resets the form for a fresh entry. It clears flags, ids and every amount box to zero, then
    ''' refreshes the lookup captions from the current id variables and leaves focus on DcContatti.
    ''' </summary>
    Private Sub Azzera()
        ' Cd_conto, C_Contatto and C_contoCp are zeroed before the lookups below run, so DCBItem,
        ' DcContatti and DcBanca are looked up with id 0. Cd_Progetto, C_SedeCompetenza, C_SedeAmm
        ' and C_Valuta are not reset here and keep their earlier values.
        Cd_conto = 0

        C_Contatto = 0
        C_contoCp = 0
        DCSedeAmm.Text = ""

        ' Errore_Dati is cleared so a data-error state from a previous entry does not carry over
        ' to the new one.
        Errore_Dati = False
        C_Contatto = 0
        DcContatti.Text = ""
        DCSede.Text = ""
        DcValuta.Text = ""
        IrpefLorda.Text = "0,00"
        Loan.Text = "0,00"
        Acconti.Text = "0,00"
        Advance.Text = "0,00"
        Loan.Text = "0,00"
        Ref_Nr.Text = ""
        EmolumentoNetto.Text = "0,00"
        NumeroTransazione.Text = ""
        N_Pagamento.Text = ""
        N_Advance.Text = ""

        C_Contatto = 0
        Id_busta_dettaglio = 0
        'in inserimento serve
        Id_Busta = 0

        Eurodepositi.Text = "0,00"
        EmolumentoNetto.Text = "0,00"

        IrpefLorda.Text = "0,00"
        Acconti.Text = "0,00"
        ' Some boxes are zeroed with FormatNumber(0, 2), which yields the current culture's zero
        ' with two decimals, and others with the literal "0,00". The two texts match only under a
        ' culture whose decimal separator is a comma.
        S_budget.Text = FormatNumber(0, 2)
        Saldo1.Text = FormatNumber(0, 2)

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

        EmolumentoLordo.Text = FormatNumber(0, 2)

        'marzo 2020
        DCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Cd_Progetto)
        ' Each lookup passes a source name, a display expression, a key column and an id. The
        ' clearing above must come first so these captions reflect the ids as just reset; the
        ' empty texts set earlier for DCSede, DCSedeAmm, DcContatti and DcValuta are overwritten
        ' here.
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        DcValuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        DcBanca.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp)

        ' Focus is set last, after all texts are filled, so entry restarts from DcContatti.
        DcContatti.Focus()
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry means the first keystroke replaces the amount instead of
    ''' appending to it. Every Oneri and OneriOng Enter handler does the same for its own box.
    ''' </summary>
    Private Sub Oneri0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Oneri0.Enter
        With Oneri0
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub Oneri1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Oneri1.Enter
        With Oneri1
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub Oneri2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Oneri2.Enter
        With Oneri2
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub Oneri3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Oneri3.Enter
        With Oneri3
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub Oneri4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Oneri4.Enter
        With Oneri4
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Only Enter (KeyAscii 13) confirms the amount; other keys are typed normally. The handlers
    ''' for Oneri1–4 follow the same steps and differ only in the box they read and the OneriOng box
    ''' they focus next.
    ''' </summary>
    Private Sub Oneri0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Oneri0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            ' Marking the key handled stops the TextBox from processing the Enter keystroke
            ' itself.
            eventArgs.Handled = True
            ' A non-numeric entry, including an empty box, is replaced by zero rather than
            ' rejected. Under a culture with comma decimals and dot grouping, FormatNumber renders
            ' a value of 1234,5 as 1.234,50.
            If IsNumeric(Oneri0.Text) Then
                ImportoConVirgola = Oneri0.Text
                ControllaVirgola(ImportoConVirgola)
                Oneri0.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Oneri0.Text = "0,00"
            End If
            ' EmolumentoNetto is normalised on every confirmation: a numeric value is reformatted
            ' to two decimals, and anything else becomes zero. The second check runs after the
            ' first, so it catches only text that was non-numeric from the start.
            If IsNumeric(EmolumentoNetto.Text) Then
                EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            End If
            If Not (IsNumeric(EmolumentoNetto.Text)) Then
                EmolumentoNetto.Text = "0,00"
            End If
            ' Totale_busta runs only after both the edited charge and EmolumentoNetto hold
            ' two-decimal text, so the totals are recomputed from cleaned values.
            Totale_busta()
            ' Each charge is followed by its OneriOng counterpart in the entry order.
            OneriOng0.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Oneri0_KeyPress, reading Oneri1 and moving on to OneriOng1.
    ''' </summary>
    Private Sub Oneri1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Oneri1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(Oneri1.Text) Then
                ImportoConVirgola = Oneri1.Text
                ControllaVirgola(ImportoConVirgola)
                Oneri1.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Oneri1.Text = "0,00"
            End If
            If IsNumeric(EmolumentoNetto.Text) Then
                EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            End If
            If Not (IsNumeric(EmolumentoNetto.Text)) Then
                EmolumentoNetto.Text = "0,00"
            End If
            Totale_busta()
            OneriOng1.Focus()
        End If
    End Sub

    Private Sub Oneri2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Oneri2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(Oneri2.Text) Then
                ImportoConVirgola = Oneri2.Text
                ControllaVirgola(ImportoConVirgola)
                Oneri2.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Oneri2.Text = "0,00"
            End If
            If IsNumeric(EmolumentoNetto.Text) Then
                EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            End If
            If Not (IsNumeric(EmolumentoNetto.Text)) Then
                EmolumentoNetto.Text = "0,00"
            End If
            Totale_busta()
            OneriOng2.Focus()
        End If
    End Sub

    Private Sub Oneri3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Oneri3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(Oneri3.Text) Then
                ImportoConVirgola = Oneri3.Text
                ControllaVirgola(ImportoConVirgola)

                Oneri3.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Oneri3.Text = "0,00"
            End If

            If IsNumeric(EmolumentoNetto.Text) Then
                EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            End If
            If Not (IsNumeric(EmolumentoNetto.Text)) Then
                EmolumentoNetto.Text = "0,00"
            End If
            Totale_busta()
            OneriOng3.Focus()
        End If
    End Sub

    Private Sub Oneri4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Oneri4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(Oneri4.Text) Then
                ImportoConVirgola = Oneri4.Text
                ControllaVirgola(ImportoConVirgola)

                Oneri4.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Oneri4.Text = "0,00"
            End If

            If IsNumeric(EmolumentoNetto.Text) Then
                EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            End If
            If Not (IsNumeric(EmolumentoNetto.Text)) Then
                EmolumentoNetto.Text = "0,00"
            End If
            Totale_busta()
            OneriOng4.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Whole-text selection on entry, as for the Oneri boxes, so typing overwrites the previous
    ''' amount.
    ''' </summary>
    Private Sub OneriOng0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OneriOng0.Enter
        With OneriOng0
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub OneriOng1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OneriOng1.Enter
        With OneriOng1
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub OneriOng2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OneriOng2.Enter
        With OneriOng2
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub OneriOng3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OneriOng3.Enter
        With OneriOng3
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub OneriOng4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OneriOng4.Enter
        With OneriOng4
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Confirms the paired amount, recomputes totals and moves on to the next pair's Oneri box, or
    ''' to DcBanca if that box is disabled. A disabled pair therefore ends the chain early.
    ''' </summary>
    Private Sub OneriOng0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OneriOng0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNumeric(OneriOng0.Text) Then
                eventArgs.Handled = True
                ImportoConVirgola = OneriOng0.Text
                ControllaVirgola(ImportoConVirgola)
                OneriOng0.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                OneriOng0.Text = "0,00"
            End If
            If IsNumeric(EmolumentoNetto.Text) Then
                EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            End If
            If Not (IsNumeric(EmolumentoNetto.Text)) Then
                EmolumentoNetto.Text = "0,00"
            End If
            Totale_busta()
            'marzo 2020
            If Oneri1.Enabled Then
                ' Whether Oneri1 is enabled decides the next stop. For example, if Oneri1 is
                ' disabled, Enter here lands on DcBanca and pairs 1–4 are skipped.
                Oneri1.Focus()
            Else
                DcBanca.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same steps as OneriOng0_KeyPress, continuing to Oneri2, or to DcBanca when Oneri2 is
    ''' disabled.
    ''' </summary>
    Private Sub OneriOng1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OneriOng1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(OneriOng1.Text) Then
                ImportoConVirgola = OneriOng1.Text
                ControllaVirgola(ImportoConVirgola)
                OneriOng1.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                OneriOng1.Text = "0,00"
            End If
            If IsNumeric(EmolumentoNetto.Text) Then
                EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            End If
            If Not (IsNumeric(EmolumentoNetto.Text)) Then
                EmolumentoNetto.Text = "0,00"
            End If
            Totale_busta()

            'marzo 2020
            If Oneri2.Enabled Then
                Oneri2.Focus()
            Else
                DcBanca.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps again, continuing to Oneri3, or to DcBanca when Oneri3 is disabled.
    ''' </summary>
    Private Sub OneriOng2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OneriOng2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(OneriOng2.Text) Then
                ImportoConVirgola = OneriOng2.Text
                ControllaVirgola(ImportoConVirgola)
                OneriOng2.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                OneriOng2.Text = "0,00"
            End If
            If IsNumeric(EmolumentoNetto.Text) Then
                EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            End If
            If Not (IsNumeric(EmolumentoNetto.Text)) Then
                EmolumentoNetto.Text = "0,00"
            End If
            Totale_busta()

            'marzo 2020
            If Oneri3.Enabled Then
                Oneri3.Focus()
            Else
                DcBanca.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps again, continuing to Oneri4, or to DcBanca when Oneri4 is disabled.
    ''' </summary>
    Private Sub OneriOng3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OneriOng3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then

            eventArgs.Handled = True

            If IsNumeric(OneriOng3.Text) Then
                ImportoConVirgola = OneriOng3.Text
                ControllaVirgola(ImportoConVirgola)
                OneriOng3.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                OneriOng3.Text = "0,00"
            End If
            If IsNumeric(EmolumentoNetto.Text) Then
                EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            End If
            If Not (IsNumeric(EmolumentoNetto.Text)) Then
                EmolumentoNetto.Text = "0,00"
            End If

            Totale_busta()
            'marzo 2020
            If Oneri4.Enabled Then
                Oneri4.Focus()
            Else
                DcBanca.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Last box in the chain: there is no further pair, so after the totals are recomputed focus
    ''' goes straight to DcBanca.
    ''' </summary>
    Private Sub OneriOng4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OneriOng4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(OneriOng4.Text) Then

                ImportoConVirgola = OneriOng4.Text
                ControllaVirgola(ImportoConVirgola)
                OneriOng4.Text = FormatNumber(ImportoConVirgola, 2)
            Else

                OneriOng4.Text = "0,00"
            End If
            If IsNumeric(EmolumentoNetto.Text) Then
                EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            End If
            If Not (IsNumeric(EmolumentoNetto.Text)) Then
                EmolumentoNetto.Text = "0,00"
            End If
            ' Totals are refreshed before focus leaves the charge area, so DcBanca is reached with
            ' up-to-date figures.
            Totale_busta()
            'marzo 2020
            DcBanca.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Option10–12 are kept mutually exclusive in code: checking one clears the other two, and
    ''' CaricaDcBitem reloads DCBItem for the new choice.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        ' With Option Strict Off, eventSender.Checked is resolved at run time on the sender
        ' object. Clearing the sibling options raises their own CheckedChanged with Checked False,
        ' which this test ignores, so CaricaDcBitem runs once per selection.
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If

    End Sub

    ''' <summary>
    ''' Mirror of Option10_CheckedChanged, clearing Option10 and Option12 instead.
    ''' </summary>
    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If

    End Sub

    ''' <summary>
    ''' Mirror of Option10_CheckedChanged, clearing Option10 and Option11 instead.
    ''' </summary>
    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            CaricaDcBitem()
        End If

    End Sub

    ''' <summary>
    ''' Enter or Tab (KeyAscii 13 or 9) confirms the reference: it is trimmed to 50 characters and
    ''' focus moves on to NrPr.
    ''' </summary>
    Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Example: a 62-character reference keeps characters 1 to 50, since Mid counts from 1.
            ' Texts of 50 characters or fewer are left unchanged.
            If Len(Ref_Nr.Text) > 50 Then
                Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)
            End If
            NrPr.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Applies the same 50-character cap whenever focus leaves the box by any means, so the limit
    ''' holds even without pressing Enter or Tab.
    ''' </summary>
    Private Sub Ref_Nr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ref_Nr.Leave
        ' On Error Resume Next makes any error during the trimming continue silently instead of
        ' being raised.
        On Error Resume Next

        If Len(Ref_Nr.Text) > 50 Then
            Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)
        End If

    End Sub

    ''' <summary>
    ''' Enter on NrPr moves focus to DcValuta; other keys are typed normally.
    ''' </summary>
    Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            DcValuta.Focus()
        End If

    End Sub

    Private Sub NrPr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NrPr.Enter
        'seleziona tutto il contenuto del campo se l'utente effettua la selezione tramite il mouse
        '*****************************************************************************************
        With NrPr
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

	
End Class
