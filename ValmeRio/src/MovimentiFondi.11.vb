' Drives a tab of a Windows Forms form: mutually exclusive checkboxes, each change followed by
' RidimensionaCBL; a grid drill-down that opens Sm_Conti for the selected transaction; and preset
' buttons that tick fund checkboxes for configured accounts. Preset handlers call AzzeraCBLCheck
' first, map each account id to a fund index through the elencofondi table, then tick the matching
' box through CaricaCBLCheckCBL or an inline Select Case. The 45 fund boxes share one fixed order,
' CheckCBL77 to CheckCBL99 then CheckCBL46 to CheckCBL67, used by DisableCheckCBL and by the index
' mapping. State passes through shared fields such as i, C_Progetto, N_transizione and
' Sede_Passaggio, and Option Strict Off lets Object values convert implicitly.
Option Strict Off
Option Explicit On
Partial Friend Class MovimentiFondi
  Inherits System.Windows.Forms.Form
  ''' <summary>
  ''' When the tab is entered, shows the display text for the ids held in C_Progetto, C_SedeComp,
  ''' C_SedeAmm and C_Valuta. Each text is read by CaricaValoriControlli.CaricaValore from the given
  ''' table, text column and key column.
  ''' </summary>
  Private Sub SSTabCBL_TabPage2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SSTabCBL_TabPage2.Enter
    ' With errors resumed, a lookup that throws leaves that control's Text as it was, and the
    ' remaining lookups still run.
    On Error Resume Next
    DataCombo1.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)
    ' This lookup and the next read the same ElencoSedi column; the two controls differ only in
    ' which stored id is used as the key.
    DataCombo2.Text = CaricaValoriControlli.CaricaValore("ElencoSedi", "Città", "idSede", C_SedeComp)
    DataSedeAmm.Text = CaricaValoriControlli.CaricaValore("ElencoSedi", "Città", "idSede", C_SedeAmm)
    DCValute.Text = CaricaValoriControlli.CaricaValore("Valute", "Descrizione", "id", C_Valuta)
  End Sub
  ''' <summary>
  ''' CheckCBL71, CheckCBL72, CheckCBL73 and CheckBL74 form one exclusive group: ticking any of them
  ''' clears the other three. This handler and the three after it repeat the same steps, changing
  ''' only the box being tested.
  ''' </summary>
  Private Sub CheckCBL71_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckCBL71.Click
    ' Only a tick clears the others; unticking can leave the group empty, which the next test
    ' handles. Setting CheckState from code raises no Click event, so the boxes cleared here do
    ' not re-enter their own handlers.
    If CheckCBL71.CheckState = CheckState.Checked Then
      CheckCBl72.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckCBL73.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckBL74.CheckState = System.Windows.Forms.CheckState.Unchecked
    End If
    ' When the whole group is empty and IsNt(C_Progetto) holds, CheckCBL68 and CheckCBL70 are
    ' cleared as well; otherwise they keep their state.
    If CheckBL74.CheckState <> CheckState.Checked And CheckCBl72.CheckState <> CheckState.Checked And CheckCBL73.CheckState <> CheckState.Checked And CheckCBL71.CheckState <> CheckState.Checked And IsNt(C_Progetto) Then
      CheckCBL68.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckCBL70.CheckState = System.Windows.Forms.CheckState.Unchecked
    End If
    ' Runs after every click, whichever branch was taken.
    RidimensionaCBL()
  End Sub
  ''' <summary>
  ''' Same exclusive-group steps as CheckCBL71_Click, with CheckCBL72 as the box that clears the
  ''' other three.
  ''' </summary>
  Private Sub CheckCBl72_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckCBL72.Click
    If CheckCBl72.CheckState = System.Windows.Forms.CheckState.Checked Then
      CheckCBL71.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckCBL73.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckBL74.CheckState = System.Windows.Forms.CheckState.Unchecked
    End If
    If CheckBL74.CheckState <> CheckState.Checked And CheckCBl72.CheckState <> CheckState.Checked And CheckCBL73.CheckState <> CheckState.Checked And CheckCBL71.CheckState <> CheckState.Checked And IsNt(C_Progetto) Then
      CheckCBL68.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckCBL70.CheckState = System.Windows.Forms.CheckState.Unchecked
    End If
    RidimensionaCBL()
  End Sub
  ''' <summary>
  ''' Same exclusive-group steps, with CheckCBL73 as the box that clears the other three.
  ''' </summary>
  Private Sub CheckCBL73_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckCBL73.Click
    If CheckCBL73.CheckState = System.Windows.Forms.CheckState.Checked Then
      CheckCBL71.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckCBL72.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckBL74.CheckState = System.Windows.Forms.CheckState.Unchecked
    End If
    If CheckBL74.CheckState <> CheckState.Checked And CheckCBl72.CheckState <> CheckState.Checked And CheckCBL73.CheckState <> CheckState.Checked And CheckCBL71.CheckState <> CheckState.Checked And IsNt(C_Progetto) Then
      CheckCBL68.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckCBL70.CheckState = System.Windows.Forms.CheckState.Unchecked
    End If
    RidimensionaCBL()
  End Sub
  ''' <summary>
  ''' Same exclusive-group steps, with CheckBL74 as the box that clears the other three.
  ''' </summary>
  Private Sub CheckBL74_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckBL74.Click
    If CheckBL74.CheckState = System.Windows.Forms.CheckState.Checked Then
      CheckCBL71.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckCBL72.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckCBL73.CheckState = System.Windows.Forms.CheckState.Unchecked
    End If
    If CheckBL74.CheckState <> CheckState.Checked And CheckCBl72.CheckState <> CheckState.Checked And CheckCBL73.CheckState <> CheckState.Checked And CheckCBL71.CheckState <> CheckState.Checked And IsNt(C_Progetto) Then
      CheckCBL68.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckCBL70.CheckState = System.Windows.Forms.CheckState.Unchecked
    End If
    RidimensionaCBL()
  End Sub
  ''' <summary>
  ''' Disables and relabels all 45 fund boxes: CheckCBL77 to CheckCBL99 (23 boxes), then CheckCBL46
  ''' to CheckCBL67 (22 boxes). This matches the order the Select Case blocks use for fund indexes 0
  ''' to 44, so index 0 is CheckCBL77 and index 23 is CheckCBL46.
  ''' </summary>
  Private Sub DisableCheckCBL()
    CheckCBL77.Enabled = False
    CheckCBL78.Enabled = False
    CheckCBL79.Enabled = False
    CheckCBL80.Enabled = False
    CheckCBL81.Enabled = False
    CheckCBL82.Enabled = False
    CheckCBL83.Enabled = False
    CheckCBL84.Enabled = False
    CheckCBL85.Enabled = False
    CheckCBL86.Enabled = False
    CheckCBL87.Enabled = False
    CheckCBL88.Enabled = False
    CheckCBL89.Enabled = False
    CheckCBL90.Enabled = False
    CheckCBL91.Enabled = False
    CheckCBL92.Enabled = False
    CheckCBL93.Enabled = False
    CheckCBL94.Enabled = False
    CheckCBL95.Enabled = False
    CheckCBL96.Enabled = False
    CheckCBL97.Enabled = False
    CheckCBL98.Enabled = False
    CheckCBL99.Enabled = False
    CheckCBL46.Enabled = False
    CheckCBL47.Enabled = False
    CheckCBL48.Enabled = False
    CheckCBL49.Enabled = False
    CheckCBL50.Enabled = False
    CheckCBL51.Enabled = False
    CheckCBL52.Enabled = False
    CheckCBL53.Enabled = False
    CheckCBL54.Enabled = False
    CheckCBL55.Enabled = False
    CheckCBL56.Enabled = False
    CheckCBL57.Enabled = False
    CheckCBL58.Enabled = False
    CheckCBL59.Enabled = False
    CheckCBL60.Enabled = False
    CheckCBL61.Enabled = False
    CheckCBL62.Enabled = False
    CheckCBL63.Enabled = False
    CheckCBL64.Enabled = False
    CheckCBL65.Enabled = False
    CheckCBL66.Enabled = False
    CheckCBL67.Enabled = False
    ' After this call every one of the 45 boxes is both disabled and captioned "Non Utilizzato". A
    ' box meant for use has to be re-enabled and relabelled afterwards.
    CheckCBL77.Text = "Non Utilizzato"
    CheckCBL78.Text = "Non Utilizzato"
    CheckCBL79.Text = "Non Utilizzato"
    CheckCBL80.Text = "Non Utilizzato"
    CheckCBL81.Text = "Non Utilizzato"
    CheckCBL82.Text = "Non Utilizzato"
    CheckCBL83.Text = "Non Utilizzato"
    CheckCBL84.Text = "Non Utilizzato"
    CheckCBL85.Text = "Non Utilizzato"
    CheckCBL86.Text = "Non Utilizzato"
    CheckCBL87.Text = "Non Utilizzato"
    CheckCBL88.Text = "Non Utilizzato"
    CheckCBL89.Text = "Non Utilizzato"
    CheckCBL90.Text = "Non Utilizzato"
    CheckCBL91.Text = "Non Utilizzato"
    CheckCBL92.Text = "Non Utilizzato"
    CheckCBL93.Text = "Non Utilizzato"
    CheckCBL94.Text = "Non Utilizzato"
    CheckCBL95.Text = "Non Utilizzato"
    CheckCBL96.Text = "Non Utilizzato"
    CheckCBL97.Text = "Non Utilizzato"
    CheckCBL98.Text = "Non Utilizzato"
    CheckCBL99.Text = "Non Utilizzato"
    CheckCBL46.Text = "Non Utilizzato"
    CheckCBL47.Text = "Non Utilizzato"
    CheckCBL48.Text = "Non Utilizzato"
    CheckCBL49.Text = "Non Utilizzato"
    CheckCBL50.Text = "Non Utilizzato"
    CheckCBL51.Text = "Non Utilizzato"
    CheckCBL52.Text = "Non Utilizzato"
    CheckCBL53.Text = "Non Utilizzato"
    CheckCBL54.Text = "Non Utilizzato"
    CheckCBL55.Text = "Non Utilizzato"
    CheckCBL56.Text = "Non Utilizzato"
    CheckCBL57.Text = "Non Utilizzato"
    CheckCBL58.Text = "Non Utilizzato"
    CheckCBL59.Text = "Non Utilizzato"
    CheckCBL60.Text = "Non Utilizzato"
    CheckCBL61.Text = "Non Utilizzato"
    CheckCBL62.Text = "Non Utilizzato"
    CheckCBL63.Text = "Non Utilizzato"
    CheckCBL64.Text = "Non Utilizzato"
    CheckCBL65.Text = "Non Utilizzato"
    CheckCBL66.Text = "Non Utilizzato"
    CheckCBL67.Text = "Non Utilizzato"
  End Sub
  ''' <summary>
  ''' Opens Sm_Conti for the selected grid row. The handler saves the scroll and selection
  ''' positions, copies the row's numerotransazione and idsede cells into N_transizione and
  ''' Sede_Passaggio, then hides this form.
  ''' </summary>
  Private Sub CommandCBL1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandCBL1.Click
    On Error Resume Next
    If IsNt(DataGridCBL.Rows.Count) Then
      Exit Sub
    End If
    On Error Resume Next
    ' The first visible row and the current row index are stored in PosStart1 and PosDgv1 before
    ' the form is hidden.
    PosStart1 = DataGridCBL.FirstDisplayedScrollingRowIndex
    ' PosDgv1 is zeroed first. With no current row, the next line throws, the error is resumed,
    ' and PosDgv1 stays 0 instead of keeping an earlier index.
    PosDgv1 = 0
    PosDgv1 = DataGridCBL.CurrentRow.Index
    ' With no current row, the cursor is reset and no form is opened.
    If DataGridCBL.CurrentRow Is Nothing Then
      Me.Cursor = System.Windows.Forms.Cursors.Default
      Exit Sub
    End If
    ' Cells are read by column name. If a named column is absent, the error is resumed and the
    ' field keeps its previous value.
    N_transizione = DataGridCBL.Rows(DataGridCBL.CurrentRow.Index).Cells("numerotransazione").Value
    Sede_Passaggio = DataGridCBL.Rows(DataGridCBL.CurrentRow.Index).Cells("idsede").Value
    Me.Cursor = System.Windows.Forms.Cursors.Default

    ' Sm_Conti is not opened when IsNt(N_transizione) holds.
    If IsNt(N_transizione) Then Exit Sub
    ' Sm_Conti is loaded only after N_transizione and Sede_Passaggio are set; this form is then
    ' hidden, not closed.
    TreatForms.LoadForm("Sm_Conti", True)
    Me.Hide()

  End Sub
  ''' <summary>
  ''' Clears CheckCBL68 and CheckCBL70 when none of CheckCBL69, CheckCBL71, CheckCBL72, CheckCBL73
  ''' and CheckBL74 is ticked, then recomputes through RidimensionaCBL. Unlike the group handlers,
  ''' this first test does not depend on C_Progetto, and it also counts CheckCBL69.
  ''' </summary>
  Private Sub CommandCBL2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandCBL2.Click
    If CheckBL74.CheckState <> CheckState.Checked And CheckCBl72.CheckState <> CheckState.Checked And CheckCBL73.CheckState <> CheckState.Checked And CheckCBL71.CheckState <> CheckState.Checked And CheckCBL69.CheckState <> CheckState.Checked Then
      CheckCBL68.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckCBL70.CheckState = System.Windows.Forms.CheckState.Unchecked
    End If
    If IsNt(C_Progetto) And CheckBL74.CheckState <> CheckState.Checked And CheckCBl72.CheckState <> CheckState.Checked And CheckCBL73.CheckState <> CheckState.Checked And CheckCBL71.CheckState <> CheckState.Checked And CheckCBL69.CheckState <> CheckState.Checked Then
      CheckCBL68.CheckState = System.Windows.Forms.CheckState.Unchecked
      CheckCBL70.CheckState = System.Windows.Forms.CheckState.Unchecked
    End If
    RidimensionaCBL()
  End Sub
  ''' <summary>
  ''' Preset that ticks the fund boxes linked to the F_ContoInvii and F_ContoTransfers accounts.
  ''' Each account id becomes a fund index by reading the id column of elencofondi where idconto
  ''' equals that account id, converted with CDbl.
  ''' </summary>
  Private Sub CommandCBL3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandCBL3.Click
    ' Runs before any tick is set, so the ticks set below come after it.
    AzzeraCBLCheck()
    ' An account for which IsNt holds is skipped entirely, with no lookup.
    If Not IsNt(F_ContoInvii) Then
      ' No error trapping is active in this handler, so a lookup result that CDbl cannot convert
      ' raises an exception out of the click.
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", F_ContoInvii))
      CaricaCBLCheckCBL(i)
    End If
    If Not IsNt(F_ContoTransfers) Then
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", F_ContoTransfers))
      ' The index is mapped inline here rather than through CaricaCBLCheckCBL. Indexes 0 to 22 go
      ' to CheckCBL77 through CheckCBL99, and 23 to 44 go to CheckCBL46 through CheckCBL67; for
      ' example, index 25 ticks CheckCBL48 (46 + 25 - 23). A value outside 0 to 44, or not a whole
      ' number, matches no Case and ticks nothing.
      Select Case i
        Case 0
          CheckCBL77.CheckState = CheckState.Checked
        Case 1
          CheckCBL78.CheckState = CheckState.Checked
        Case 2
          CheckCBL79.CheckState = CheckState.Checked
        Case 3
          CheckCBL80.CheckState = CheckState.Checked
        Case 4
          CheckCBL81.CheckState = CheckState.Checked
        Case 5
          CheckCBL82.CheckState = CheckState.Checked
        Case 6
          CheckCBL83.CheckState = CheckState.Checked
        Case 7
          CheckCBL84.CheckState = CheckState.Checked
        Case 8
          CheckCBL85.CheckState = CheckState.Checked
        Case 9
          CheckCBL86.CheckState = CheckState.Checked
        Case 10
          CheckCBL87.CheckState = CheckState.Checked
        Case 11
          CheckCBL88.CheckState = CheckState.Checked
        Case 12
          CheckCBL89.CheckState = CheckState.Checked
        Case 13
          CheckCBL90.CheckState = CheckState.Checked
        Case 14
          CheckCBL91.CheckState = CheckState.Checked
        Case 15
          CheckCBL92.CheckState = CheckState.Checked
        Case 16
          CheckCBL93.CheckState = CheckState.Checked
        Case 17
          CheckCBL94.CheckState = CheckState.Checked
        Case 18
          CheckCBL95.CheckState = CheckState.Checked
        Case 19
          CheckCBL96.CheckState = CheckState.Checked
        Case 20
          CheckCBL97.CheckState = CheckState.Checked
        Case 21
          CheckCBL98.CheckState = CheckState.Checked
        Case 22
          CheckCBL99.CheckState = CheckState.Checked
        Case 23
          CheckCBL46.CheckState = CheckState.Checked
        Case 24
          CheckCBL47.CheckState = CheckState.Checked
        Case 25
          CheckCBL48.CheckState = CheckState.Checked
        Case 26
          CheckCBL49.CheckState = CheckState.Checked
        Case 27
          CheckCBL50.CheckState = CheckState.Checked
        Case 28
          CheckCBL51.CheckState = CheckState.Checked
        Case 29
          CheckCBL52.CheckState = CheckState.Checked
        Case 30
          CheckCBL53.CheckState = CheckState.Checked
        Case 31
          CheckCBL54.CheckState = CheckState.Checked
        Case 32
          CheckCBL55.CheckState = CheckState.Checked
        Case 33
          CheckCBL56.CheckState = CheckState.Checked
        Case 34
          CheckCBL57.CheckState = CheckState.Checked
        Case 35
          CheckCBL58.CheckState = CheckState.Checked
        Case 36
          CheckCBL59.CheckState = CheckState.Checked
        Case 37
          CheckCBL60.CheckState = CheckState.Checked
        Case 38
          CheckCBL61.CheckState = CheckState.Checked
        Case 39
          CheckCBL62.CheckState = CheckState.Checked
        Case 40
          CheckCBL63.CheckState = CheckState.Checked
        Case 41
          CheckCBL64.CheckState = CheckState.Checked
        Case 42
          CheckCBL65.CheckState = CheckState.Checked
        Case 43
          CheckCBL66.CheckState = CheckState.Checked
        Case 44
          CheckCBL67.CheckState = CheckState.Checked
      End Select
    End If
  End Sub
  ''' <summary>
  ''' Opens the elenco_FlagConti form and hides this one, leaving every checkbox as it is.
  ''' </summary>
  Private Sub CommandCBL34_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandCBL34.Click
    TreatForms.LoadForm("elenco_FlagConti", True)
    Me.Hide()
  End Sub
  ''' <summary>
  ''' Preset for income: resets through AzzeraCBLCheck, ticks the box for Id_ContoIntroiti through
  ''' the inline index mapping, then hands the fund index of Id_CreditiProgettiRealizzati to
  ''' CaricaCBLCheckCBL.
  ''' </summary>
  Private Sub CommandCBL4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandCBL4.Click
    AzzeraCBLCheck()
    If Not IsNt(Id_ContoIntroiti) Then
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", Id_ContoIntroiti))
      ' Same mapping as in CommandCBL3_Click; for example, fund index 5 ticks CheckCBL82 (77 + 5)
      ' and index 40 ticks CheckCBL63.
      Select Case i
        Case 0
          CheckCBL77.CheckState = CheckState.Checked
        Case 1
          CheckCBL78.CheckState = CheckState.Checked
        Case 2
          CheckCBL79.CheckState = CheckState.Checked
        Case 3
          CheckCBL80.CheckState = CheckState.Checked
        Case 4
          CheckCBL81.CheckState = CheckState.Checked
        Case 5
          CheckCBL82.CheckState = CheckState.Checked
        Case 6
          CheckCBL83.CheckState = CheckState.Checked
        Case 7
          CheckCBL84.CheckState = CheckState.Checked
        Case 8
          CheckCBL85.CheckState = CheckState.Checked
        Case 9
          CheckCBL86.CheckState = CheckState.Checked
        Case 10
          CheckCBL87.CheckState = CheckState.Checked
        Case 11
          CheckCBL88.CheckState = CheckState.Checked
        Case 12
          CheckCBL89.CheckState = CheckState.Checked
        Case 13
          CheckCBL90.CheckState = CheckState.Checked
        Case 14
          CheckCBL91.CheckState = CheckState.Checked
        Case 15
          CheckCBL92.CheckState = CheckState.Checked
        Case 16
          CheckCBL93.CheckState = CheckState.Checked
        Case 17
          CheckCBL94.CheckState = CheckState.Checked
        Case 18
          CheckCBL95.CheckState = CheckState.Checked
        Case 19
          CheckCBL96.CheckState = CheckState.Checked
        Case 20
          CheckCBL97.CheckState = CheckState.Checked
        Case 21
          CheckCBL98.CheckState = CheckState.Checked
        Case 22
          CheckCBL99.CheckState = CheckState.Checked
        Case 23
          CheckCBL46.CheckState = CheckState.Checked
        Case 24
          CheckCBL47.CheckState = CheckState.Checked
        Case 25
          CheckCBL48.CheckState = CheckState.Checked
        Case 26
          CheckCBL49.CheckState = CheckState.Checked
        Case 27
          CheckCBL50.CheckState = CheckState.Checked
        Case 28
          CheckCBL51.CheckState = CheckState.Checked
        Case 29
          CheckCBL52.CheckState = CheckState.Checked
        Case 30
          CheckCBL53.CheckState = CheckState.Checked
        Case 31
          CheckCBL54.CheckState = CheckState.Checked
        Case 32
          CheckCBL55.CheckState = CheckState.Checked
        Case 33
          CheckCBL56.CheckState = CheckState.Checked
        Case 34
          CheckCBL57.CheckState = CheckState.Checked
        Case 35
          CheckCBL58.CheckState = CheckState.Checked
        Case 36
          CheckCBL59.CheckState = CheckState.Checked
        Case 37
          CheckCBL60.CheckState = CheckState.Checked
        Case 38
          CheckCBL61.CheckState = CheckState.Checked
        Case 39
          CheckCBL62.CheckState = CheckState.Checked
        Case 40
          CheckCBL63.CheckState = CheckState.Checked
        Case 41
          CheckCBL64.CheckState = CheckState.Checked
        Case 42
          CheckCBL65.CheckState = CheckState.Checked
        Case 43
          CheckCBL66.CheckState = CheckState.Checked
        Case 44
          CheckCBL67.CheckState = CheckState.Checked
      End Select

    End If
    ' The second account is passed to CaricaCBLCheckCBL instead of going through a Select Case.
    If Not IsNt(Id_CreditiProgettiRealizzati) Then
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", Id_CreditiProgettiRealizzati))
      CaricaCBLCheckCBL(i)
    End If
  End Sub
  ''' <summary>
  ''' Export is delegated to EsportaInExcelCBL with nothing prepared beforehand.
  ''' </summary>
  Private Sub CommandCBL5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandCBL5.Click
    EsportaInExcelCBL()
  End Sub
  ''' <summary>
  ''' Preset that ticks the fund boxes of several configured accounts. Each account is looked up in
  ''' elencofondi and passed to CaricaCBLCheckCBL, and the handler ends by ticking CheckCBL68.
  ''' </summary>
  Private Sub CommandCBL6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandCBL6.Click
    AzzeraCBLCheck()
    ' The first two accounts are handled before error trapping is switched on, so a failing lookup
    ' or conversion here ends the handler with an exception.
    If Not IsNt(F_ContoTransfersDaLoco) Then
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", F_ContoTransfersDaLoco))
      CaricaCBLCheckCBL(i)
    End If
    If Not IsNt(Id_ContoIntroiti) Then
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", Id_ContoIntroiti))
      CaricaCBLCheckCBL(i)
    End If
    ' From here on every error is resumed. If the lookup or CDbl fails, i keeps its previous
    ' value, and the following CaricaCBLCheckCBL(i) call still runs with that value.
    On Error Resume Next
    If Not IsNt(F_ContoInviiTraloco) Then
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", F_ContoInviiTraloco))
      CaricaCBLCheckCBL(i)
    End If

    If Not IsNt(F_ProgettiDebiti_V_Ong) Then
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", F_ProgettiDebiti_V_Ong))
      CaricaCBLCheckCBL(i)
    End If
    If Not IsNt(F_ContoPrestitiAProgetti) Then
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", F_ContoPrestitiAProgetti))
      CaricaCBLCheckCBL(i)
    End If

    If Not IsNt(F_ProgettiCreditiOng) Then
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", F_ProgettiCreditiOng))
      CaricaCBLCheckCBL(i)
    End If

    ' IdContoLeggiRecupero is tested, looked up and passed on in the same way as the accounts
    ' above.
    If Not IsNt(IdContoLeggiRecupero) Then
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", IdContoLeggiRecupero))
      CaricaCBLCheckCBL(i)
    End If
    If Not IsNt(IdContoLeggiRecupero) Then
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", IdContoLeggiRecupero))
      CaricaCBLCheckCBL(i)
    End If

    If Not IsNt(IdContoLeggiRecupero) Then
      i = CDbl(CaricaValoriControlli.CaricaValore("elencofondi", "id", "idconto", IdContoLeggiRecupero))
      CaricaCBLCheckCBL(i)
    End If
    ' CheckCBL68 is ticked unconditionally, even when every account above was skipped by IsNt.
    CheckCBL68.CheckState = System.Windows.Forms.CheckState.Checked

  End Sub
End Class
