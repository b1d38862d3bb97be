' Drives the form for recording a double-entry movement against a contact. It clears and refills
' the input fields from a stored transaction, checks invoice numbers for duplicates, and keeps
' three option buttons mutually exclusive. It also relabels the form in the chosen language. ADODB
' recordsets (rrcd0, rrcd1) run queries over the shared connection cn. The form reads and writes
' shared variables such as N_transizione, Sede_Passaggio, P_BadgeOri and C_Contatto, so the values
' other code sets before loading it decide what Prepara_inserimento preloads. Closing the form
' resets those variables.
Imports ADODB

Partial Class S_Partitadoppia_A
  Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These labels and Frame4 are declared WithEvents so Handles clauses can bind to them;
    ''' TraduciFormS_partitadoppia_A sets all of their captions.
    ''' </summary>
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label

  Private Sub S_Partitadoppia_A_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    ' With Resume Next, a failure in any step below, such as closing Scegli_Badge, is skipped and
    ' the remaining resets and Back_Form still run.
    On Error Resume Next


    ' Clearing the shared transaction, site and badge values means Prepara_inserimento will not
    ' reload this session's transaction on a later load unless other code sets them again.
    C_conto_2 = 0
    C_fornitore_2 = 0
    C_progetto_2 = 0
    P_BadgeOri = ""
    N_transizione = 0
    Sede_Passaggio = 0
    N_Badge = ""
    Scegli_Badge.Close()
    Back_Form()

  End Sub

  Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
    With NumeroFattura
      ' Selecting the whole text on entry lets typing replace the old number instead of appending
      ' to it.
      .Select(0, Len(.Text))
    End With
  End Sub

  Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

    ' Enter moves on to the invoice date; the key is passed through unchanged and is marked
    ' handled only when its code is 0.
    If KeyAscii = 13 Then
      DataFattura.Focus()
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If
  End Sub
  Private Sub NumeroFattura_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Leave
    ' The duplicate check runs only when both an invoice number and a contact are present;
    ' otherwise leaving the field does nothing.
    If Not IsNt(NumeroFattura.Text) And Not IsNt(C_Contatto) Then
      TblInput = " select *"
      TblInput = TblInput & " from partitadoppia"
      TblInput = TblInput & " where"
      TblInput = TblInput & " idcontatto = " & C_Contatto
      TblInput = TblInput & " and"
      ' Single quotes are doubled so the number stays one SQL literal, e.g. A'1 is sent as 'A''1'.
      TblInput = TblInput & " numerofatturaacquisto = '" & Replace(NumeroFattura.Text, "'", "''") & "'"
      ' rrcd0 is a shared recordset, so every path below closes it before exiting; ADO raises an
      ' error when Open is called on a recordset that is already open.
      rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset,
      LockTypeEnum.adLockPessimistic)
      If Not rrcd0.EOF Then
        ' All five language variants are set before S_Ask is called, whatever the client language
        ' is.
        ITA = "E' già stata registrata una fattura con lo stesso numero" & vbCrLf & "Vuoi registrare ugualmente ?"
        ENG = "Invoice number already exists, double it?"
        ESP = "Ya existe el número de la factura, el doble que?"
        POR = "Número da fatura já existe, duplicá-la?"
        FRA = "Numéro de facture existe déjà, le doubler?"
        ' Yes accepts the duplicate and moves on to the date; No sends the user back to the number
        ' field.
        If MsgBox(S_Ask(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
          rrcd0.Close()
          DataFattura.Focus()
          Exit Sub
        Else
          rrcd0.Close()
          ' Focus is set through BeginInvoke so the request runs after the Leave event has
          ' finished; a direct Focus call from inside Leave may not take effect in WinForms.
          Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(Sub() NumeroFattura.Focus()))
          With NumeroFattura
            .Select(0, Len(.Text))
          End With
          Exit Sub
        End If
      End If
      rrcd0.Close()
    End If

  End Sub

  Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
    ' The sender is read late-bound. Unchecking the other two raises their own CheckedChanged with
    ' Checked False, which skips this block, so CaricaDcBitem runs once per selection.
    If eventSender.Checked Then
      Option11.Checked = False
      Option12.Checked = False

      CaricaDcBitem()
    End If
  End Sub
  Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
    If eventSender.Checked Then
      Option10.Checked = False
      Option12.Checked = False

      CaricaDcBitem()
    End If
  End Sub
  Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
    If eventSender.Checked Then
      Option10.Checked = False
      Option11.Checked = False
      CaricaDcBitem()
    End If
  End Sub

  Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

    If KeyAscii = 13 Then
      ' Handled stops the Enter key from being processed further by the textbox; focus then moves
      ' to NrPr.
      eventArgs.Handled = True
      NrPr.Focus()
    End If
  End Sub

  Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

    If KeyAscii = 13 Then
      eventArgs.Handled = True
      ' DataCombo4 is enabled first because a disabled control cannot take focus.
      DataCombo4.Enabled = True
      DataCombo4.Focus()
    End If
  End Sub

  Private Sub NrPr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NrPr.Enter
    With NrPr
      .Select(0, Len(.Text))
    End With
  End Sub

  Private Sub Prepara_inserimento()
    ' The contact, account, badge and document fields are cleared on every call, even when no
    ' transaction is preloaded below.
    C_Conto = 0
    C_IdGruppo_1 = 0
    C_Contatto = 0
    N_Badge = ""
    NrPr.Text = ""
    NumeroFattura.Text = ""
    DataFattura.Text = ""

    ' Only when N_transizione is set does this load the transaction, filtered by both its number
    ' and Sede_Passaggio.
    If Not IsNt(N_transizione) Then
      sql = "select * from partitadoppia where numerotransazione = " & (N_transizione) & " and idsede = " & Sede_Passaggio
      With rrcd1
        .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' If several rows match, only the first one fills the fields; if none match, the fields
        ' stay as cleared above.
        If Not .EOF Then
          C_SedeCompetenza = .Fields("IdSedeCompetenza").Value
          C_progetto_2 = .Fields("idprogettorendiconto").Value
          Id_SedeAmm = .Fields("IdSedeAmm").Value
          C_Valuta = .Fields("IdValuta").Value
          ' The transaction date fills Data and Data_report, and DataFattura copies Data_report's
          ' text so the invoice date starts equal to it.
          Data.Text = .Fields("dataTransazione").Value
          Data_report.Text = .Fields("dataTransazione").Value
          DataFattura.Text = Data_report.Text
          Description.Text = .Fields("Description").Value
        End If
        .Close()
      End With

      ' Resume Next is active from here to the end of the method, so a failed badge lookup leaves
      ' BadgeAddebitato unchanged without raising.
      On Error Resume Next
      If Not IsNt(P_BadgeOri) Then
        N_Badge = P_BadgeOri
        ' The badge caption is the contatti expression of company name, a space and badge for the
        ' row whose badge equals N_Badge.
        BadgeAddebitato.Text = CaricaLikeValore("contatti",
                                                "NomeSocietà  + ' ' + Badge", "badge", N_Badge)
      End If
    End If


  End Sub

  Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
    ' An empty selection is ignored; otherwise the combo hides itself and the labels are
    ' retranslated.
    If Not ComboLingua.Text = "" Then
      ComboLingua.Visible = False
      TraduciFormS_partitadoppia_A()
    End If

  End Sub

  Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter

    On Error Resume Next

    With ComboLingua
      ' The list is cleared before it is refilled, so entering the combo again does not add the
      ' three codes twice.
      .Items.Clear()
      .Items.Add("EN")
      .Items.Add("ES")
      .Items.Add("IT")
    End With

    ' F_Lingua("") supplies the initial code, and it is then selected so typing replaces it.
    ComboLingua.Text = F_Lingua("")
    With ComboLingua
      .Select(0, Len(.Text))
    End With
  End Sub

  Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    ' Enter (13) or Tab (9) confirms the typed code just as choosing an item does.
    If KeyAscii = 13 Or KeyAscii = 9 Then
      If Not ComboLingua.Text = "" Then
        ComboLingua.Visible = False
        TraduciFormS_partitadoppia_A()
      End If

    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If
  End Sub

  Private Sub TraduciFormS_partitadoppia_A()
    On Error Resume Next

    ' Nothing happens unless IsLd reports S_partitadoppia_A as loaded.
    If IsLd("S_partitadoppia_A") = False Then Exit Sub


    ' Each branch sets the same set of captions. A code other than EN, ES, PO or FR, including an
    ' empty one, gets the Case Else texts, and with Resume Next a failing assignment is skipped
    ' without stopping the rest.
    Select Case Id_LinguaClient

      Case "EN"

        With Me
          .Frame1.Text = "Account to be debited"
          .Frame4.Text = "Detailles"
          .Label1.Text = "Only B.Items Project A---->Z"
          .Label10.Text = "Project"
          .Label11.Text = "Pr.Nt."
          .Label12.Text = "Currency"
          .Label14.Text = "Fixed exchange"
          .Label15.Text = "Euro"
          .Label16.Text = "Balance"
          .Label18.Text = "Doc. Number"
          .Label19.Text = "Doc. Date"
          .Label2.Text = "Debit account"
          .Label21.Text = "Bookkeeping - Simple to Simple"
          .Label22.Text = "Branch"
          .Label24.Text = "Field"
          .Label25.Text = "View: Digit B.Items"
          .Label26.Text = "Clear filters"
          .Label3.Text = "Description"
          .Label4.Text = "Ref nr"
          .Label5.Text = "Amount"
          .Label6.Text = "Deb/Creditor"
          .Label7.Text = "Date"
          .Label8.Text = "Report Date"
          .Label9.Text = "Last Rcd. Number"
        End With

      Case "ES"

        With Me
          .Frame1.Text = "La cuenta de adeudo"
          .Frame4.Text = "Detalles"
          .Label1.Text = "Sólo B. Elementos Proyecto A---->Z"
          .Label10.Text = "Proyecto"
          .Label11.Text = "Pr.Nt."
          .Label12.Text = "Moneda"
          .Label14.Text = "Cambio fijo"
          .Label15.Text = "Euro"
          .Label16.Text = "Balanza"
          .Label18.Text = "Doc. Número"
          .Label19.Text = "Fecha Doc."
          .Label2.Text = "Cuenta de débito"
          .Label21.Text = "Contabilidad - Simple a simple"
          .Label22.Text = "Rama Principal"
          .Label24.Text = "Rama Adm."
          .Label25.Text = "Ver: Dígito B.Artículos"
          .Label26.Text = "Limpiar Filtros"
          .Label3.Text = "Descripción"
          .Label4.Text = "Ref nr"
          .Label5.Text = "Importe"
          .Label6.Text = "Deu/Acreedore"
          .Label7.Text = "Fecha"
          .Label8.Text = "Informe Fecha"
          .Label9.Text = "Último Número de inscripción. Inserted"
        End With

      Case "PO"

        With Me
          .Frame1.Text = "Conta a ser debitada"
          .Frame4.Text = "Detalhes"
          .Label1.Text = "Somente B.Items Projeto A---->Z"
          .Label10.Text = "Projeto"
          .Label11.Text = "Pr.Nt."
          .Label12.Text = "Moeda"
          .Label14.Text = "Câmbios fixo"
          .Label15.Text = "Euro"
          .Label16.Text = "Saldo Da Conta"
          .Label18.Text = "Número Doc."
          .Label19.Text = "Data Doc."
          .Label2.Text = "Dando conta"
          .Label21.Text = "Contabilidadde - Simples a simples"
          .Label22.Text = "Filial Comp."
          .Label24.Text = "Filial debitado"
          .Label25.Text = "Visualizar: Dígito B.Itens"
          .Label26.Text = "Limpar filtros"
          .Label3.Text = "Descrição"
          .Label4.Text = "Ref nr"
          .Label5.Text = "Valor"
          .Label6.Text = "Cre/Devedores"
          .Label7.Text = "Data"
          .Label8.Text = "Data relatório"
          .Label9.Text = "Último Número Reg. Inserida"
        End With

      Case "FR"
        With Me
          .Frame1.Text = "Compte à débiter"
          .Frame4.Text = "Détails"
          .Label1.Text = "Uniquement le projet B.Items A---->Z"
          .Label10.Text = "Projet"
          .Label11.Text = "Pr.Nt."
          .Label12.Text = "Devise"
          .Label14.Text = "Changer fixe"
          .Label15.Text = "Euro"
          .Label16.Text = "Solde du compte"
          .Label18.Text = "Nombre Doc."
          .Label19.Text = "Date de Doc."
          .Label2.Text = "Rendre des comptes"
          .Label21.Text = "Comptabilisation - simples à simples"
          .Label22.Text = "Branche Compétence"
          .Label24.Text = "Branche Adm"
          ' ChrW(&HA0) is a non-breaking space, so the caption cannot wrap on either side of the
          ' colon.
          .Label25.Text = "Vue" & ChrW(&HA0) & ":" & ChrW(&HA0) & "Chiffre B.Items"
          .Label26.Text = "Effacer les filtres"
          .Label3.Text = "Description"
          .Label4.Text = "Ref nr"
          .Label5.Text = "Montant"
          .Label6.Text = "Déb/Créancier"
          .Label7.Text = "Date"
          .Label8.Text = "Date du rapport"
          .Label9.Text = "Dernière Nombre Reg. Inséré"
        End With
      Case Else

        With Me
          .Frame1.Text = "Conto da addebitare"
          .Frame4.Text = "Dettagli"
          .Label1.Text = "Solo B.Items Progetto A---->Z"
          .Label10.Text = "Progetto"
          .Label11.Text = "PR. Nt."
          .Label12.Text = "Valuta"
          .Label14.Text = "Cambio Fisso"
          .Label15.Text = "Euro"
          .Label16.Text = "Saldo Conto"
          .Label18.Text = "Numero Doc."
          .Label19.Text = "Data Doc."
          .Label2.Text = "Conto in Dare"
          .Label21.Text = "Contabilita - Semplice a semplice"
          .Label22.Text = "Sede Competenza"
          .Label24.Text = "Sede Secondaria"
          .Label25.Text = "Visualizza: Digit B.Items"
          .Label26.Text = "Rimuovi filtri"
          .Label3.Text = "Descrizione movimento"
          .Label4.Text = "Ref nr"
          .Label5.Text = "Importo"
          .Label6.Text = "Fornitore"
          .Label7.Text = "Data"
          .Label8.Text = "Data report"
          .Label9.Text = "Ultimo Numero Reg. inserito"
        End With


    End Select

  End Sub


End Class
