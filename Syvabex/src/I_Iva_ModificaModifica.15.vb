' Drives the edit form for a VAT register entry, where the register type picked in Combo4 sets
' tipoiva and every later field depends on it. Choosing a VAT section runs CaricaDataReg, which
' proposes a registration date and sets C_DataDef. Choosing a VAT treatment runs
' VisualizzaTrattamentoIva, which fills the rate fields and locks or unlocks the entry controls.
' The handlers share form-level state (sql, tipoiva, C_traiva, Sezionale_Iva, C_DataDef,
' C_Pagamento). DCSezionale and DCIvaTrattamento send focus back to Combo4 until tipoiva holds a
' value, so the type must be chosen first.
Imports ADODB
Partial Friend Class I_Iva_ModificaModifica
  Inherits System.Windows.Forms.Form
#Region "Functions"
  ''' <summary>
  ''' Builds one of four account queries on conti, chosen by which option button is checked, then
  ''' loads DCBItem. Option12 and the fallback branch build the same text: accounts of project
  ''' 10000001 plus, when IsNt(C_ProgettoRendiconto) is False, that project too. Option10 and
  ''' Option11 filter on a single project, which is 10000001 only when IsNt(C_ProgettoRendiconto) is
  ''' True. Only Option10 shows and sorts code before name.
  ''' </summary>
  Private Sub CaricaDcBitem()
    If Option12.Checked = True Then

      sql = "SELECT  "
      sql = sql & vbCrLf & " Idconto, "
      sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
      sql = sql & vbCrLf & " From conti "
      sql = sql & vbCrLf & " where ("
      sql = sql & vbCrLf & " (idprogetto = 10000001) "
      If IsNt(C_ProgettoRendiconto) = False Then
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
      End If
      sql = sql & vbCrLf & " )"
      ' Every branch drops accounts whose ContoReport ends in ".0" and accounts referenced by any
      ' Tipoanagrafica row.
      sql = sql & vbCrLf & " and not (contoreport like '%.0')"
      sql = sql & vbCrLf & " and not exists (Select idconto from Tipoanagrafica TA where idconto = conti.idconto)"
      sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
    ElseIf Option10.Checked = True Then
      sql = "SELECT  "
      sql = sql & vbCrLf & " Idconto, "
      sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
      sql = sql & vbCrLf & " From conti "
      sql = sql & vbCrLf & " where ("
      sql = sql & vbCrLf & " idprogetto =  "
      If IsNt(C_ProgettoRendiconto) = True Then
        sql = sql & vbCrLf & " 10000001"
      Else
        ' No line break is added here, so with C_ProgettoRendiconto = 5 the clause reads
        ' "idprogetto =  5".
        sql = sql & C_ProgettoRendiconto
      End If
      sql = sql & vbCrLf & " )"
      sql = sql & vbCrLf & " and not (contoreport like '%.0')"
      sql = sql & vbCrLf & " and not exists (Select idconto from Tipoanagrafica TA where idconto = conti.idconto)"
      sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
    ElseIf Option11.Checked = True Then
      sql = "SELECT  "
      sql = sql & vbCrLf & " Idconto, "
      sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
      sql = sql & vbCrLf & " From conti "
      sql = sql & vbCrLf & " where ("
      sql = sql & vbCrLf & " idprogetto =  "
      If IsNt(C_ProgettoRendiconto) = True Then
        sql = sql & vbCrLf & " 10000001"
      Else
        sql = sql & C_ProgettoRendiconto
      End If
      sql = sql & vbCrLf & " )"
      sql = sql & vbCrLf & " and not exists (Select idconto from Tipoanagrafica TA where idconto = conti.idconto)"
      sql = sql & vbCrLf & " and not (contoreport like '%.0')"
      sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
    Else
      sql = "SELECT  "
      sql = sql & vbCrLf & " Idconto, "
      sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
      sql = sql & vbCrLf & " From conti "
      sql = sql & vbCrLf & " where ("
      sql = sql & vbCrLf & " (idprogetto = 10000001) "
      If IsNt(C_ProgettoRendiconto) = False Then
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
      End If
      sql = sql & vbCrLf & " )"
      sql = sql & vbCrLf & " and not (contoreport like '%.0')"
      sql = sql & vbCrLf & " and not exists (Select idconto from Tipoanagrafica TA where idconto = conti.idconto)"
      sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
    End If

    ' The display column is the concatenated alias NomeConto and the stored value is Idconto.
    CaricaCB(DCBItem, sql, "NomeConto", "Idconto")
    ' Errors are ignored from here, so a failed lookup of C_Conto leaves the text DCBItem already
    ' had.
    On Error Resume Next
    DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
  End Sub
  ''' <summary>
  ''' Reads the description, code and type of treatment C_traiva from IvaTrattamento and sets the
  ''' entry controls from the type.
  ''' </summary>
  Private Sub VisualizzaTrattamentoIva()
    ' Any failing lookup or conversion below is skipped and the next statement still runs.
    On Error Resume Next
    DCIvaTrattamento.Text = CaricaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", C_traiva)
    TraIva.Text = CaricaValore("IvaTrattamento", "Sigla", "IdAutoNumber", C_traiva)
    C_tipo = CaricaValore("IvaTrattamento", "Tipo", "IdAutoNumber", C_traiva)
    ' A type above 89 disables the six treatment and reference controls and colours them yellow.
    ' Aliquota and Detrazione are then left with their previous values. Any other type reloads
    ' both fields and restores enabled white controls.
    If C_tipo > 89 Then
      DCBItem.Enabled = False
      DCIvaTrattamento.Enabled = False
      DcBadge.Enabled = False
      Ref_Nr.Enabled = False
      NrPr.Enabled = False
      DataCombo3.Enabled = False
      DCBItem.BackColor = Color.Yellow
      DCIvaTrattamento.BackColor = Color.Yellow
      DcBadge.BackColor = Color.Yellow
      Ref_Nr.BackColor = Color.LightYellow
      NrPr.BackColor = Color.LightYellow
      DataCombo3.BackColor = Color.Yellow

    Else

      Dim rs As String
      Aliquota.Text = ""
      Detrazione.Text = ""
      rs = CaricaValore("IvaTrattamento", "Aliquota", "IdAutoNumber", C_traiva)
      ' When Aliquota is empty by IsNt, the Articolo column is used through CDbl. If that
      ' conversion fails, the error is skipped and rs keeps the empty value.
      If IsNt(rs) = True Then rs = CDbl(CaricaValore("IvaTrattamento", "Articolo", "IdAutoNumber", C_traiva))

      Aliquota.Text = rs
      Detrazione.Text = CaricaValore("IvaTrattamento", "QuotaDetrazione", "IdAutoNumber", C_traiva)
      DCBItem.Enabled = True
      DCIvaTrattamento.Enabled = True
      DcBadge.Enabled = True
      Ref_Nr.Enabled = True
      NrPr.Enabled = True
      DataCombo3.Enabled = True
      DCBItem.BackColor = Color.White
      DCIvaTrattamento.BackColor = Color.White
      DcBadge.BackColor = Color.White
      Ref_Nr.BackColor = Color.White
      NrPr.BackColor = Color.White
      DataCombo3.BackColor = Color.White
    End If


  End Sub

  ''' <summary>
  ''' Proposes the registration date for section Sezionale_Iva from its last purchase or sale dates
  ''' and copies the result into C_DataDef.
  ''' </summary>
  Private Sub CaricaDataReg()
    On Error Resume Next
    TblInput = " select UltimaDataAcquisti,UltimaDataAcquistir, UltimaDatavendite, UltimaDatavenditer from ivasezionale" _
      & " where id = " & CStr(Sezionale_Iva)
    rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
    If rrcd0.EOF = False Then

      ' Purchase types A and AR read the purchase columns. Sales types V, VR and VD read the sales
      ' columns. Any other tipoiva leaves Data and Data_definitiva unchanged.
      If tipoiva = "A" Or tipoiva = "AR" Then

        ' When the plain date is later, it is used as is. Otherwise the proposal is the day after
        ' the "r" date. For example, 10/03 against 15/03 gives 16/03. DateSerial rolls day
        ' overflow, so 31/01 plus one day becomes 01/02.
        If CDate(rrcd0.Fields("UltimaDataAcquisti").Value) > CDate(rrcd0.Fields("UltimaDataAcquistir").Value) Then
          Data.Text = rrcd0.Fields("UltimaDataAcquisti").Value
          Data_definitiva = CDate(Data.Text)
        Else
          Data.Text = DateSerial(Year(rrcd0.Fields("UltimaDataAcquistir").Value), Month(rrcd0.Fields("UltimaDataAcquistir").Value), Day(rrcd0.Fields("UltimaDataAcquistir").Value) + 1)
          Data_definitiva = CDate(Data.Text)
        End If

      ElseIf tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then
        If CDate(rrcd0.Fields("UltimaDatavendite").Value) > CDate(rrcd0.Fields("UltimaDatavenditer").Value) Then
          Data.Text = rrcd0.Fields("UltimaDatavendite").Value
          Data_definitiva = CDate(Data.Text)
        Else
          Data.Text = DateSerial(Year(rrcd0.Fields("UltimaDatavenditer").Value), Month(rrcd0.Fields("UltimaDatavenditer").Value), Day(rrcd0.Fields("UltimaDatavenditer").Value) + 1)
          Data_definitiva = CDate(Data.Text)
        End If

      End If
    End If
    ' The recordset is closed even when no row was found. C_DataDef then takes whatever
    ' Data_definitiva already held.
    rrcd0.Close()
    C_DataDef = Data_definitiva
  End Sub

#End Region
  ''' <summary>
  ''' Only codes shorter than three characters are accepted. Here tipoiva keeps the raw code and
  ''' only C_TipoIva gets the mapped value (P→A, S→V, PD→AR, PS→VR). Unmapped codes such as VD leave
  ''' C_TipoIva unchanged.
  ''' </summary>
  Private Sub Combo4_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.SelectedIndexChanged
    If IsNt(Combo4.Text) = False And Len(Combo4.Text) < 3 Then
      tipoiva = Trim(Combo4.Text)
      If tipoiva = "P" Then C_TipoIva = "A"
      If tipoiva = "S" Then C_TipoIva = "V"
      If tipoiva = "PD" Then C_TipoIva = "AR"
      If tipoiva = "PS" Then C_TipoIva = "VR"
      DCSezionale.Enabled = True
      DCSezionale.Focus()
    End If
  End Sub
  Private Sub Combo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Enter
    On Error Resume Next
    With Combo4
      .Select(0, Len(.Text))
    End With
  End Sub
  ''' <summary>
  ''' Enter (13) or Tab (9) is consumed. Unlike the selection handler, this maps tipoiva itself, so
  ''' "P" becomes "A".
  ''' </summary>
  Private Sub Combo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Combo4.KeyPress
    If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
      e.Handled = True


      If IsNt(Combo4.Text) = False And Len(Combo4.Text) < 3 Then
        tipoiva = Trim(Combo4.Text)
        If tipoiva = "P" Then tipoiva = "A"
        If tipoiva = "S" Then tipoiva = "V"
        If tipoiva = "PD" Then tipoiva = "AR"
        If tipoiva = "PS" Then tipoiva = "VR"

        DCSezionale.Focus()

      End If
    End If
  End Sub
  ''' <summary>
  ''' Applies the same code mapping on leaving, sets the counterpart label by language, and enables
  ''' NumeroFattura only for purchases.
  ''' </summary>
  Private Sub Combo4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Leave
    Label22.Visible = True
    NumeroFattura.Enabled = True
    If IsNt(Combo4.Text) = False And Len(Combo4.Text) < 3 Then
      tipoiva = Trim(Combo4.Text)
      If tipoiva = "P" Then tipoiva = "A"
      If tipoiva = "S" Then tipoiva = "V"
      If tipoiva = "PD" Then tipoiva = "AR"
      If tipoiva = "PS" Then tipoiva = "VR"

    End If
    If tipoiva = "A" Then
      If Id_LinguaClient = "EN" Then
        Label5.Text = "Supplier"
      Else
        Label5.Text = "Fornitore"
      End If
    ElseIf tipoiva = "AR" Then
      If Id_LinguaClient = "EN" Then
        Label5.Text = "Supplier"
      Else
        Label5.Text = "Fornitore"
      End If

    ElseIf tipoiva = "V" Then
      If Id_LinguaClient = "EN" Then
        Label5.Text = "Client"
      Else
        Label5.Text = "Cliente"
      End If
    ElseIf tipoiva = "VR" Then
      If Id_LinguaClient = "EN" Then
        Label5.Text = "Client"
      Else
        Label5.Text = "Cliente"
      End If

    ElseIf tipoiva = "VD" Then
      If Id_LinguaClient = "EN" Then
        Label5.Text = "Client"
      Else
        Label5.Text = "Cliente"
      End If


    End If
    If tipoiva = "A" Or tipoiva = "AR" Then
      NumeroFattura.Enabled = True
    ElseIf tipoiva = "V" Or tipoiva = "VR" Then
      NumeroFattura.Enabled = False
    ElseIf tipoiva = "VD" Then
      NumeroFattura.Enabled = False
    Else
      ' Any value other than the five known codes clears tipoiva. The Enter handlers of
      ' DCSezionale and DCIvaTrattamento test that value and send focus back to Combo4.
      tipoiva = ""
    End If
  End Sub
  ''' <summary>
  ''' Stores the chosen section, reloads its dates, and moves focus to Data.
  ''' </summary>
  Private Sub DCSezionale_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSezionale.SelectionChangeCommitted
    If DCSezionale.SelectedValue Is Nothing Then Exit Sub
    Sezionale_Iva = DCSezionale.SelectedValue
    DCSezionale.Text = DCSezionale.GetItemText(DCSezionale.SelectedItem)
    If IsNt(Sezionale_Iva) = False Then

      CaricaDataReg()
      ' A date earlier than C_DataDef is moved to the first day of the following month. C_DataDef
      ' 16/03 gives 01/04, and a December date rolls to January of the next year through month 13.
      If CDate(Data.Text) < C_DataDef Then
        Data.Text = DateSerial(Year(C_DataDef), Month(C_DataDef) + 1, 1)
      End If
      Data.Enabled = True
      Data.Focus()
    End If
  End Sub
  Private Sub DCSezionale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSezionale.Enter
    If (IsNt(tipoiva) = True) Then
      Combo4.Focus()
      Exit Sub
    End If
    With DCSezionale
      .Select(0, Len(.Text))
    End With
  End Sub
  ''' <summary>
  ''' Enter or Tab is consumed only once a section is stored. Otherwise the key passes through
  ''' unhandled.
  ''' </summary>
  Private Sub DCSezionale_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSezionale.KeyPress
    If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

      If IsNt(Sezionale_Iva) = False Then
        e.Handled = True

        ' The text is rebuilt as the first two characters of the id followed by the description,
        ' so id 12345 shows as "12 " plus the description.
        DCSezionale.Text = CaricaValore("ivasezionale", "LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione", "id", Sezionale_Iva)

        CaricaDataReg()
        If CDate(Data.Text) < C_DataDef Then
          Data.Text = DateSerial(Year(C_DataDef), Month(C_DataDef) + 1, 1)
        End If
        Data.Enabled = True
        Data.Focus()
        Exit Sub
      End If

    End If
  End Sub
  ''' <summary>
  ''' Requires tipoiva first. A missing treatment is defaulted to 0 before the display refresh.
  ''' </summary>
  Private Sub DCIvaTrattamento_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCIvaTrattamento.Enter
    If (IsNt(tipoiva) = True) Then
      Combo4.Focus()
      Exit Sub
    End If
    If IsNt(C_traiva) = True Then
      C_traiva = 0
    End If
    Call VisualizzaTrattamentoIva()
    On Error Resume Next
    With DCIvaTrattamento
      .Select(0, Len(.Text))
    End With
  End Sub
  ''' <summary>
  ''' Stores the chosen treatment, refreshes fields and locks, then focuses DCBItem whatever
  ''' C_traiva is.
  ''' </summary>
  Private Sub DCIvaTrattamento_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCIvaTrattamento.SelectionChangeCommitted
    If DCIvaTrattamento.SelectedValue Is Nothing Then Exit Sub

    C_traiva = DCIvaTrattamento.SelectedValue
    DCIvaTrattamento.Text = DCIvaTrattamento.GetItemText(DCIvaTrattamento.SelectedItem)
    Call VisualizzaTrattamentoIva()
    If C_traiva = 1 Then
      DCBItem.Focus()
    Else
      DCBItem.Focus()
    End If
  End Sub
  ''' <summary>
  ''' With no treatment stored, Enter or Tab is consumed but nothing else happens.
  ''' </summary>
  Private Sub DCIvaTrattamento_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIvaTrattamento.KeyPress
    If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
      e.Handled = True
      On Error Resume Next
      If IsNt(C_traiva) = False Then
        Call VisualizzaTrattamentoIva()
        If C_traiva = 1 Then
          DCBItem.Focus()
        Else
          DCBItem.Focus()
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' An empty description or the word "Inserisci" is replaced by the contact name, " Fatt.Num. "
  ''' and the invoice number, cut to 60 characters.
  ''' </summary>
  Private Sub DescrizioneRiga_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescrizioneRiga.Enter
    If IsNt(DescrizioneRiga.Text) = True Or DescrizioneRiga.Text = "Inserisci" Then
      DescrizioneRiga.Text = DataCombo2.Text & " Fatt.Num. " & NumeroFattura.Text
      If Len(DescrizioneRiga.Text) > 60 Then DescrizioneRiga.Text = Mid(DescrizioneRiga.Text, 1, 60)
    End If
    With DescrizioneRiga
      .Select(0, Len(.Text))
    End With
  End Sub
  ''' <summary>
  ''' Reacts only to Enter, not Tab, and only when a description exists.
  ''' </summary>
  Private Sub DescrizioneRiga_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DescrizioneRiga.KeyPress

    If Asc(e.KeyChar) = 13 Then
      e.Handled = True
      If IsNt(DescrizioneRiga.Text) = False Then
        ' DataCombo3 is disabled when the treatment type is above 89, and in that case focus goes
        ' straight to the amounts. Treatment 1 with type A or VR opens only ImportoPrelievi. Every
        ' other case also enables ImportoDepositi and focuses it.
        If DataCombo3.Enabled = False Then
          If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
            ImportoPrelievi.Enabled = True
            ImportoPrelievi.Focus()
          Else
            ImportoPrelievi.Enabled = True
            ImportoDepositi.Enabled = True
            ImportoDepositi.Focus()
          End If
        Else
          DataCombo3.Focus()
        End If

      End If
    End If
  End Sub

  Private Sub ComboBox1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboBox1.Enter

    On Error Resume Next
    ' Reloads the text from C_Pagamento on each entry, discarding unsaved typing. Lookup errors
    ' are ignored.
    ComboBox1.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)

    With ComboBox1
      .Select(0, Len(.Text))
    End With
  End Sub
  Private Sub ComboBox1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
    If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
      e.Handled = True
      DataFattura.Focus()
    End If
  End Sub
  Private Sub ComboBox1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectionChangeCommitted
    If ComboBox1.SelectedValue Is Nothing Then Exit Sub

    ' Only the committed selection changes C_Pagamento. Typed text and the keyboard path leave it
    ' as it was.
    C_Pagamento = ComboBox1.SelectedValue

    ComboBox1.Text = ComboBox1.GetItemText(ComboBox1.SelectedItem)
    DataFattura.Focus()
  End Sub
  ''' <summary>
  ''' Loads contacts and payment conditions only when Ripeti is True. The flag is cleared first, so
  ''' later activations skip the reload.
  ''' </summary>
  Private Sub I_Iva_ModificaModifica_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    If Ripeti = True Then
      Ripeti = False
      sql = "SELECT  "
      sql = sql & vbCrLf & " IdContatto, "
      sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as NomeSocieta "
      sql = sql & vbCrLf & " From contatti "
      sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
      CaricaCB(DataCombo2, sql, "NomeSocieta", "idcontatto")
      CaricaCB(ComboBox1, "SELECT Idpagamento, Descrizione From condizionipagamento ORDER BY  Descrizione", "Descrizione", "Idpagamento")


      ' Errors are ignored here, so a missing contact or payment leaves that combo text as
      ' CaricaCB left it.
      On Error Resume Next
      DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)

      ComboBox1.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
    End If
  End Sub

End Class
