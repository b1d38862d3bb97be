' Records a contract amount and splits it among several contributions, each paired with accounts
' and, where an account needs one, a contact, then saves it through Aggiorna_Lgg. When an amount
' field gets focus while blank, it is filled from the selected project's budget and quota
' percentages. Pressing Enter in an amount field normalizes the decimal separator through
' ControllaVirgola and formats the value to two decimals. The combo boxes write their selected ids
' into the shared C_ variables and pass focus along a fixed chain, so Enter walks the user through
' the form in order. Command1 recomputes the ONG share as the remainder, validates, asks for
' confirmation, saves, and then clears every field and variable with Azzera.
Partial Friend Class I_Contratto
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Validates in a fixed order, stopping at the first problem and focusing the control that needs
  ''' fixing; nothing is saved until every check passes and the user confirms.
  ''' </summary>
  Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
    ' With resume-next in force, an error on any line just moves on to the next line, so the Err
    ' check after the remainder calculation is where a conversion failure is caught.
    On Error Resume Next


    Dim Risp As String
    If IsNt(Contratto.Text) Then
      Contratto.Focus()
      Exit Sub
    End If
    If IsNt(ContributoEf.Text) Then
      ContributoEf.Focus()
      Exit Sub
    End If

    ' Blank optional amounts become zero so the subtraction below can convert every field.
    If IsNt(ContributoOngV.Text) Then ContributoOngV.Text = "0,00"
    If IsNt(ContributoAL.Text) Then ContributoAL.Text = "0,00"
    If IsNt(ContributoCP.Text) Then ContributoCP.Text = "0,00"
    If IsNt(ContributoEf.Text) Then ContributoEf.Text = "0,00"

    ' Clearing first makes Err.Number below reflect only the remainder calculation, for example a
    ' Contratto text that CDbl cannot read.
    Err.Clear()
    ' The ONG share is the remainder: Contratto 10.000,00 minus Ef 6.000,00, CP 2.000,00, AL
    ' 1.000,00 and OngV 500,00 gives 500,00.
    ContributoONG.Text = FormatNumber(CDbl(Contratto.Text) + 0 - (CDbl(ContributoEf.Text) + 0) - (CDbl(ContributoCP.Text) + 0) - (CDbl(ContributoAL.Text) + 0) - (CDbl(ContributoOngV.Text) + 0), 2)
    If Err.Number <> 0 Then
      MsgBox(S_NonCompleto(), MsgBoxStyle.Exclamation)
      Contratto.Focus()
      Exit Sub
    End If

    ' Confirmation comes before the remaining selection checks, so after answering Yes the routine
    ' can still stop on a missing field with nothing saved.
    Risp = S_Salvo()
    If MsgBox(Risp, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
      Exit Sub
    End If

    If IsNt(C_Progetto) Then
      DcProgetto.Focus()
      Exit Sub
    End If
    ' Data must parse as a date; this check and the ones that show a message are the only ones
    ' that do more than move focus.
    If IsDate(Data.Text) = False Then
      Risp = S_NonCompleto()
      MsgBox(Risp, MsgBoxStyle.Exclamation)
      Exit Sub
    End If
    ' The badge number is looked up from the Ef contact when one is chosen; otherwise N_Badge
    ' keeps its previous value.
    If IsNt(C_ContattoD) = False Then N_Badge = F_Badge(C_ContattoD)
    ' When F_Anagrafica holds for an account, that account needs a contact, so a missing contact
    ' clears the contact combo and sends the user there; the same rule follows for the CP accounts
    ' with Data5 and the AL accounts with Data8.
    If F_Anagrafica(C_ContoDd) And IsNt(C_ContattoD) = True Then
      C_ContattoD = (0)
      Data2.Text = ""
      Data2.Focus()
      Exit Sub
    End If
    If F_Anagrafica(C_ContoAd) And IsNt(C_ContattoD) = True Then
      C_ContattoD = (0)
      Data2.Text = ""
      Data2.Focus()
      Exit Sub
    End If
    If F_Anagrafica(C_ContoDCp) And IsNt(C_ContattoP) = True Then
      C_ContattoP = (0)
      Data5.Text = ""
      Data5.Focus()
      Exit Sub
    End If
    If F_Anagrafica(C_ContoACp) And IsNt(C_ContattoP) = True Then
      C_ContattoP = (0)
      Data5.Text = ""
      Data5.Focus()
      Exit Sub
    End If
    If F_Anagrafica(C_ContoDA) And IsNt(C_ContattoA) = True Then
      C_ContattoA = (0)
      Data8.Text = ""
      Data8.Focus()
      Exit Sub
    End If
    If F_Anagrafica(C_ContoAA) And IsNt(C_ContattoA) = True Then
      C_ContattoA = (0)
      Data8.Text = ""
      Data8.Focus()
      Exit Sub
    End If

    ' The header fields (administrative site, description, currency and site) must all be set.
    If IsNt(C_SedeAmm) Then
      ComboSedeAmm.Focus()
      Exit Sub
    End If
    If IsNt(C_descrizione) Then
      Description.Focus()
      Exit Sub
    End If
    If IsNt(C_Valuta) Then
      DataCombo3.Focus()
      Exit Sub
    End If
    If IsNt(C_Sede) Then
      DcProgetto.Focus()
      Exit Sub
    End If
    ' Each contribution needs both of its accounts when its amount is filled: Ef uses Data1 and
    ' Data3, CP Data4 and Data6, AL Data7 and Data9, OngV Data10 and Data11, and ONG Data12 and
    ' Data13.
    If IsNt(C_ContoDd) And IsNt(ContributoEf.Text) = False Then
      Data1.Focus()
      Exit Sub
    End If
    If IsNt(C_ContoAd) And IsNt(ContributoEf.Text) = False Then
      Data3.Focus()
      Exit Sub
    End If

    If IsNt(C_ContoDCp) And IsNt(ContributoCP.Text) = False Then
      Data4.Focus()
      Exit Sub
    End If
    If IsNt(C_ContoACp) And IsNt(ContributoCP.Text) = False Then
      Data6.Focus()
      Exit Sub
    End If

    If IsNt(C_ContoDA) And IsNt(ContributoAL.Text) = False Then
      Data7.Focus()
      Exit Sub
    End If
    If IsNt(C_ContoAA) And IsNt(ContributoAL.Text) = False Then
      Data9.Focus()
      Exit Sub
    End If
    If IsNt(C_ContoDOv) And IsNt(ContributoOngV.Text) = False Then
      Data10.Focus()
      Exit Sub
    End If
    If IsNt(C_ContoAOv) And IsNt(ContributoOngV.Text) = False Then
      Data11.Focus()
      Exit Sub
    End If
    If IsNt(C_ContoDO) And IsNt(ContributoONG.Text) = False Then
      Data12.Focus()
      Exit Sub
    End If
    If IsNt(C_ContoAO) And IsNt(ContributoONG.Text) = False Then
      Data13.Focus()
      Exit Sub
    End If

    ' The same date is passed as both bounds, so ControllaDate checks a single day against
    ' C_Progetto and Id_SedeGlobale.
    If ControllaDate(CDate(Data.Text), CDate(Data.Text), C_Progetto, Id_SedeGlobale) = False Then
      Risp = S_WrongDate()
      MsgBox(Risp, MsgBoxStyle.Critical)
      Data.Focus()
      Exit Sub
    End If
    ' Azzera is reached only after every check above has passed, so any earlier exit leaves the
    ' user's entries in place for correction.
    Aggiorna_Lgg()
    Azzera()

  End Sub

  ''' <summary>
  ''' Returns the form to its empty state: amounts to zero, every project, account and contact id to
  ''' zero, and all combo and text boxes to blank, so the next contract starts without leftover ids.
  ''' </summary>
  Private Sub Azzera()
    ContributoOngV.Text = "0,00"
    ContributoAL.Text = "0,00"
    ContributoCP.Text = "0,00"
    ContributoEf.Text = "0,00"
    ContributoONG.Text = "0,00"
    Contratto.Text = "0,00"

    C_Progetto = (0)
    C_ContoDd = (0)
    C_ContattoD = (0)
    C_ContoAd = (0)
    C_ContattoD = (0)
    C_ContoDCp = (0)

    C_ContattoP = (0)
    C_ContoACp = (0)
    C_ContattoP = (0)
    C_ContoDA = (0)
    C_ContattoP = (0)
    C_ContoAA = (0)
    C_ContattoA = (0)

    C_SedeAmm = (0)
    C_descrizione = ""
    C_Valuta = (0)
    C_Sede = (0)

    C_ContoDd = (0)
    C_ContoAd = (0)
    C_ContoDCp = (0)

    C_ContoACp = (0)
    C_ContoDA = (0)
    C_ContoAA = (0)
    C_ContoDOv = (0)
    C_ContoAOv = (0)
    C_ContoDO = (0)

    C_ContoAO = (0)
    N_Badge = ""
    Data1.Text = ""
    Data10.Text = ""
    Data11.Text = ""
    Data12.Text = ""
    Data13.Text = ""
    Data2.Text = ""
    Data3.Text = ""
    Data4.Text = ""
    Data5.Text = ""
    Data6.Text = ""
    Data7.Text = ""
    Data8.Text = ""
    Data9.Text = ""
    DcProgetto.Text = ""

    ComboSede.Text = ""
    ComboSedeAmm.Text = ""
    Data.Text = ""
    Description.Text = ""
    DataCombo3.Text = ""

  End Sub

  ''' <summary>
  ''' Recomputes the remainder as soon as the button gets focus, so the ONG share on screen is
  ''' current before the click; blank amounts are zeroed first so every CDbl gets a number.
  ''' </summary>
  Private Sub Command1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Enter
    If IsNt(Contratto.Text) Then Contratto.Text = "0,00"
    If IsNt(ContributoOngV.Text) Then ContributoOngV.Text = "0,00"
    If IsNt(ContributoAL.Text) Then ContributoAL.Text = "0,00"
    If IsNt(ContributoCP.Text) Then ContributoCP.Text = "0,00"
    If IsNt(ContributoEf.Text) Then ContributoEf.Text = "0,00"

    ContributoONG.Text = FormatNumber(CDbl(Contratto.Text) + 0 - (CDbl(ContributoEf.Text) + 0) - (CDbl(ContributoCP.Text) + 0) - (CDbl(ContributoAL.Text) + 0) - (CDbl(ContributoOngV.Text) + 0), 2)

  End Sub

  Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
    Close()
  End Sub

  Private Sub Contratto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Contratto.Enter
    ' A blank contract amount defaults to the project's budget; existing text is kept.
    If IsNt(Contratto.Text) Then Contratto.Text = FormatNumber(F_ValoreBudget(C_Progetto), 2)

    With Contratto
      ' Selecting the whole text lets the user overwrite the prefilled value by typing.
      .Select(0, Len(.Text))
    End With
  End Sub

  Private Sub Contratto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Contratto.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    ' Enter commits the typed amount; any other key passes through unchanged.
    If KeyAscii = 13 Then 'è stato premuto il tasto invio
      ' Non-numeric or blank input is replaced with zero rather than being left for the save to
      ' reject.
      If IsNumeric(Contratto.Text) And IsNt(Contratto.Text) = False Then
        ImportoConVirgola = Contratto.Text
        ' ControllaVirgola adjusts the shared ImportoConVirgola before formatting, so typing 1500
        ' shows 1.500,00 under a comma-decimal locale.
        ControllaVirgola(ImportoConVirgola)
        Contratto.Text = FormatNumber(ImportoConVirgola, 2)
      Else
        Contratto.Text = FormatNumber(0, 2)
      End If
      ' Focus goes to Data1, the first Ef account, continuing the entry order.
      Data1.Focus()
    End If
    ' The key char is written back from KeyAscii, and a zero code marks the keystroke as handled
    ' so it is dropped.
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If

  End Sub

  Private Sub Contributoef_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ContributoEf.Enter
    ' The Ef default is the budget share left after F_QuotaOng, F_QuotaTerzi and F_QuotaAltri: a
    ' budget of 10.000 with quotas 10, 20 and 5 gives 10.000 × 65 / 100 = 6.500,00. Together with
    ' the CP, AL and OngV defaults these add up to the whole budget, so accepting every default on
    ' a budget-sized contract leaves the ONG remainder at zero.
    If IsNt(ContributoEf.Text) Then ContributoEf.Text = FormatNumber((CDec(F_ValoreBudget(C_Progetto)) * (100 - F_QuotaOng(C_Progetto) - F_QuotaTerzi(C_Progetto) - F_QuotaAltri(C_Progetto))) / 100, 2)

    With ContributoEf
      .Select(0, Len(.Text))
    End With
  End Sub

  Private Sub Contributoef_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ContributoEf.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    If KeyAscii = 13 Then 'è stato premuto il tasto invio
      If IsNumeric(ContributoEf.Text) And IsNt(ContributoEf.Text) = False Then
        ImportoConVirgola = ContributoEf.Text
        ControllaVirgola(ImportoConVirgola)
        ContributoEf.Text = FormatNumber(ImportoConVirgola, 2)
      Else
        ContributoEf.Text = FormatNumber(0, 2)
      End If
      ' After Ef the chain continues to the CP accounts at Data4.
      Data4.Focus()
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If

  End Sub

  Private Sub ContributoAl_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ContributoAL.Enter
    ' The AL default is the budget times F_QuotaAltri percent: 10.000 at 5 gives 500,00.
    If IsNt(ContributoAL.Text) Then ContributoAL.Text = FormatNumber((CDec(F_ValoreBudget(C_Progetto)) * F_QuotaAltri(C_Progetto)) / 100, 2)

    With ContributoAL
      .Select(0, Len(.Text))
    End With
  End Sub

  Private Sub ContributoAl_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ContributoAL.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    If KeyAscii = 13 Then 'è stato premuto il tasto invio
      If IsNumeric(ContributoAL.Text) And IsNt(ContributoAL.Text) = False Then
        ImportoConVirgola = ContributoAL.Text
        ControllaVirgola(ImportoConVirgola)
        ContributoAL.Text = FormatNumber(ImportoConVirgola, 2)
      Else
        ContributoAL.Text = FormatNumber(0, 2)
      End If
      ' After AL the chain jumps to Data10, the first OngV account, rather than to the AL
      ' accounts.
      Data10.Focus()
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If

  End Sub

  Private Sub ContributoOngV_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ContributoOngV.Enter
    ' The OngV default is the budget times F_QuotaOng percent: 10.000 at 10 gives 1.000,00.
    If IsNt(ContributoOngV.Text) Then ContributoOngV.Text = FormatNumber((CDec(F_ValoreBudget(C_Progetto)) * F_QuotaOng(C_Progetto)) / 100, 2)

    With ContributoOngV
      .Select(0, Len(.Text))
    End With
  End Sub

  Private Sub ContributoOngV_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ContributoOngV.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    If KeyAscii = 13 Then 'è stato premuto il tasto invio
      If IsNumeric(ContributoOngV.Text) And IsNt(ContributoOngV.Text) = False Then
        ImportoConVirgola = ContributoOngV.Text
        ControllaVirgola(ImportoConVirgola)
        ContributoOngV.Text = FormatNumber(ImportoConVirgola, 2)
      Else
        ContributoOngV.Text = FormatNumber(0, 2)
      End If
      ' After OngV, focus goes to Data12, the first ONG account.
      Data12.Focus()
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If

  End Sub

  Private Sub ContributoCP_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ContributoCP.Enter
    ' The CP default is the budget times F_QuotaTerzi percent: 10.000 at 20 gives 2.000,00.
    If IsNt(ContributoCP.Text) Then ContributoCP.Text = FormatNumber((CDec(F_ValoreBudget(C_Progetto)) * F_QuotaTerzi(C_Progetto)) / 100, 2)

    With ContributoCP
      .Select(0, Len(.Text))
    End With
  End Sub

  Private Sub ContributoCP_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ContributoCP.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    If KeyAscii = 13 Then 'è stato premuto il tasto invio
      If IsNumeric(ContributoCP.Text) And IsNt(ContributoCP.Text) = False Then
        ImportoConVirgola = ContributoCP.Text
        ControllaVirgola(ImportoConVirgola)
        ContributoCP.Text = FormatNumber(ImportoConVirgola, 2)
      Else
        ContributoCP.Text = FormatNumber(0, 2)
      End If
      ' After CP the chain goes to Data7, the first AL account.
      Data7.Focus()
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If

  End Sub

  Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
    ' Every entry overwrites the date with the project's start date, discarding whatever was typed
    ' before.
    Data.Text = F_DateStart(C_Progetto)

    With Data
      .Select(0, Len(.Text))
    End With
  End Sub

  ''' <summary>
  ''' Enter validates and normalizes the date; on failure the text is reselected and focus stays
  ''' here for retyping.
  ''' </summary>
  Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
    Dim risposta As Boolean
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    If KeyAscii = 13 Then 'è stato premuto il tasto invio
      Dim TestoData As String = Data.Text
      ' Formatta_data rewrites TestoData and reports success in risposta; the rewritten text is
      ' copied back only on success.
      Formatta_data(TestoData, risposta)
      If risposta = False Then
        With Data
          .Select(0, Len(.Text))
        End With
        Data.Focus()
      Else
        Data.Text = TestoData
        ' The project-level date check runs only once a project is chosen; without one the
        ' formatted date is accepted as it is.
        If IsNt(C_Progetto) = False Then
          If DataDefinitivaLeggi(CDate(Data.Text)) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Data.Focus()
          Else
            Description.Focus()
          End If
        Else
          Description.Focus()
        End If
      End If
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If

  End Sub

  Private Sub Data3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Data3.SelectionChangeCommitted
    ' Closing the list without a choice leaves C_ContoAd unchanged.
    If Data3.SelectedValue Is Nothing Then
      Exit Sub
    End If
    On Error Resume Next
    ' The bound id, not the display text, is what Command1_Click checks.
    C_ContoAd = Data3.SelectedValue
    ' The text is reset to the display text of the chosen item, so the box shows the name rather
    ' than any partial typing.
    Data3.Text = Data3.GetItemText(Data3.SelectedItem)
    ContributoEf.Focus()
  End Sub

  Private Sub Data3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Data3.KeyPress
    Dim KeyAscii As Short = Asc(e.KeyChar)
    If KeyAscii = 13 Then 'è stato premuto il tasto invio
      On Error Resume Next
      ' Enter moves on to the Ef amount without requiring an account, unlike the Data4 to Data7
      ' handlers, which wait for a stored id.
      ContributoEf.Focus()
    End If
  End Sub

  Private Sub Data3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data3.Enter
    With Data3
      .Select(0, Len(.Text))
    End With
  End Sub

  Private Sub Data4_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Data4.SelectionChangeCommitted
    If Data4.SelectedValue Is Nothing Then
      Exit Sub
    End If
    On Error Resume Next
    ' Data4, Data5 and Data6 hold the first CP account, its contact and the second CP account,
    ' filled in that order.
    C_ContoDCp = Data4.SelectedValue
    Data4.Text = Data4.GetItemText(Data4.SelectedItem)
    Data5.Focus()
  End Sub

  Private Sub Data4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Data4.KeyPress
    Dim KeyAscii As Short = Asc(e.KeyChar)
    If KeyAscii = 13 Then 'è stato premuto il tasto invio
      On Error Resume Next
      ' Enter advances only once an account id is stored.
      If IsNt(C_ContoDCp) = False Then
        Data5.Focus()
      End If
    End If
  End Sub

  Private Sub Data4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data4.Enter
    With Data4
      .Select(0, Len(Data4.Text))
    End With
  End Sub

  Private Sub Data5_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Data5.SelectionChangeCommitted
    If Data5.SelectedValue Is Nothing Then
      Exit Sub
    End If
    On Error Resume Next
    ' The contact choice is stored in C_ContattoP, which both the checks in Command1_Click and
    ' Data5_Leave read.
    C_ContattoP = Data5.SelectedValue
    Data5.Text = Data5.GetItemText(Data5.SelectedItem)
    Data6.Focus()
  End Sub

  Private Sub Data5_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Data5.KeyPress
    Dim KeyAscii As Short = Asc(e.KeyChar)
    If KeyAscii = 13 Then 'è stato premuto il tasto invio
      On Error Resume Next
      If IsNt(C_ContattoP) = False Then
        Data6.Focus()
      End If
    End If
  End Sub

  Private Sub Data5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data5.Enter
    With Data5
      .Select(0, Len(Data5.Text))
    End With
  End Sub

  ''' <summary>
  ''' Leaving the contact combo can replace the first CP account with the contact's own account from
  ''' F_IdContoContatti, and refresh Data4 with that account's name through CaricaValore.
  ''' </summary>
  Private Sub Data5_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data5.Leave
    On Error Resume Next
    ' An existing account is replaced only when F_Anagrafica holds for it; with no account yet,
    ' the contact's account is taken without that test.
    If IsNt(C_ContoDCp) = False Then
      If F_Anagrafica(C_ContoDCp) Then
        C_ContoDCp = F_IdContoContatti(C_ContattoP)
        Data4.Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoDCp)
      End If
    Else
      C_ContoDCp = F_IdContoContatti(C_ContattoP)
      Data4.Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoDCp)
    End If
  End Sub

  Private Sub Data6_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Data6.SelectionChangeCommitted
    If Data6.SelectedValue Is Nothing Then
      Exit Sub
    End If
    On Error Resume Next
    ' Choosing the second CP account completes the group and sends focus to the CP amount.
    C_ContoACp = Data6.SelectedValue
    Data6.Text = Data6.GetItemText(Data6.SelectedItem)
    ContributoCP.Focus()
  End Sub

  Private Sub Data6_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Data6.KeyPress
    Dim KeyAscii As Short = Asc(e.KeyChar)
    If KeyAscii = 13 Then 'è stato premuto il tasto invio
      On Error Resume Next
      If IsNt(C_ContoACp) = False Then
        ContributoCP.Focus()
      End If
    End If
  End Sub

  Private Sub Data6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data6.Enter
    With Data6
      .Select(0, Len(Data6.Text))
    End With
  End Sub

  Private Sub Data7_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Data7.SelectionChangeCommitted
    If Data7.SelectedValue Is Nothing Then
      Exit Sub
    End If
    On Error Resume Next
    ' Data7, Data8 and Data9 form the AL group in the same order as the CP group.
    C_ContoDA = Data7.SelectedValue
    Data7.Text = Data7.GetItemText(Data7.SelectedItem)
    Data8.Focus()
  End Sub

  Private Sub Data7_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Data7.KeyPress
    Dim KeyAscii As Short = Asc(e.KeyChar)
    If KeyAscii = 13 Then 'è stato premuto il tasto invio
      On Error Resume Next
      ' Enter advances only once an AL account id is stored.
      If IsNt(C_ContoDA) = False Then
        Data8.Focus()
      End If
    End If
  End Sub

  Private Sub Data7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data7.Enter
    With Data7
      .Select(0, Len(Data7.Text))
    End With
  End Sub

  Private Sub Data8_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Data8.SelectionChangeCommitted
    If Data8.SelectedValue Is Nothing Then
      Exit Sub
    End If
    On Error Resume Next
    ' The selected contact goes to C_ContattoA, which Command1_Click requires when F_Anagrafica
    ' holds for either AL account.
    C_ContattoA = Data8.SelectedValue
    Data8.Text = Data8.GetItemText(Data8.SelectedItem)
    Data9.Focus()
  End Sub
End Class
