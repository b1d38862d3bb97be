' Runs part of a double-entry bookkeeping entry form. It moves focus and selects text between
' entry fields, and it asks before the same invoice number is saved twice for one contact. It
' keeps three option buttons mutually exclusive and reloads the combo lists when one is chosen,
' resets the fields and reloads the header of an existing transaction, reads and writes a
' contact's group, and sets captions for the client language. The methods share the record sets
' rrcd0, rrcd1 and rrcd10 on connection cn, so each open is paired with a close before the next
' open. Option Strict Off allows the late-bound eventSender.Checked calls below.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Class S_Partita_doppia_dd
    Inherits System.Windows.Forms.Form

    '06/03/07
    'PER IL CALCOLO IN AUTOMATICO DELLA FILIALE DEL NUOVO CODICE CONTO
    'UNA VOLTA SELEZIONATA LA VOCE A RENDICONTO NELLA COMBO
    'PER SELEZIONARE IL CONTO DA MOVIMENTARE LA VARIABILE c_contatto CONTIENE IL CODICE SELEZIONATO DALLA TABELLA CONTI
    '************************************************************** in questa tabella non esiste l'id solo il codice conto
    '2) L' AUTOMATISMO E' CHE ALL'INTERNO DEL CONTO VIENE MEMORIZZATA LA FILIALE DI RIFERIMENTO E GLI ID DEI SINGOLI CAMPI
    'PER CUI AL POSTO DI LEGGERE DALLA TABELLA PARAMETRI SI DEVE LEGGERE DALLA TABELLA CONTI
    'E CREARE UN RAPPORTO DI CORRISPONDENZA FRA IL CAMPO CONTO E IL CAMPO PIANO, IN CASO DI MANCATA
    'CORRISPONDENZA BISOGNERA GESTIRE UN ERRORE ANTICIPANDO L'AVVISO
    '3) OGNI CODICE CONTO VIENE MEMORIZZATO NELL'AREA PARTITA TRAMITE LO STORE PROCEDURE "call InserisciCodiceConto"
    '4)dim C_Conto nel CODICE ho scritto Ricerca x codice variabile 231260 0
    '5) variabili collegate sempre a questo punto: dim C_fornitore_2
    'VEDI FUNZIONE DI CHECK SE ABBIAMO SELEZIONATO UNA VOCE DALLA COMBO NEL CODICE
    '****************************************************
    'DA PRENDERE PER STRUTTURARE I DIVERSI LINGUAGGI X IL
    'PROGETTO FINALE MULTILINGUA
    '****************************************************
    '*********************************
    'PER  PRENDERE LE VARIE VOCI CONTO
    '*********************************

    Public WithEvents Label7 As System.Windows.Forms.Label
    ''' <summary>
    ''' Labels whose captions are replaced for each language in TraduciFormS_partita_doppia_dd.
    ''' </summary>
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' Group box whose caption is also set for each language in TraduciFormS_partita_doppia_dd.
    ''' </summary>
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label

    '*****************************************************************************************************************
    '***************************************************************************************************************
    '                      INTERVENTI DEL 25/02/2008
    '                      PER I PRODOTTI DELLE VARIE FILIALI
    ' LA LOGICA E' QUESTA
    ' CARICO IL CAMPO PIANO E LO CERCO ELLA RISPETTIVA CLASSIFICA
    ' CHE è ASSEGNATA AD UN PIANO COGE DI RIFERIMENTO
    ' PER CUI VADO DIRETTAMENTE AL PIANO COGE E NON AL CODICE CONTO
    ' LO FACCIO PASSARE NELLA PARTITA DOPPIA
    '***************************************************************************************************************
    '***************************************************************************************************************
    Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
        With NumeroFattura
            ' Selects the whole invoice number on entry, so the first key typed replaces the old
            ' value instead of adding to it.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
        ' The typed character is turned into its numeric code so Enter (13) can be detected.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            ' Enter moves on to the invoice date field.
            DataFattura.Focus()
        End If
        ' The code goes back into KeyChar unchanged, so ordinary characters are typed as usual.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            ' A key with code 0 is marked handled so nothing is inserted for it.
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub NumeroFattura_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Leave

        ' The duplicate check runs only when IsNt is false for both the typed number and
        ' C_Contatto, because the query needs both values.
        If Not (IsNt((NumeroFattura.Text))) And Not IsNt(Me.C_Contatto) Then
            TblInput = " select *"
            TblInput = TblInput & " from partitadoppia"
            TblInput = TblInput & " where"
            ' The contact id is put into the SQL without quotes, as a numeric value.
            TblInput = TblInput & " idcontatto" & " = " & Me.C_Contatto
            TblInput = TblInput & " and"
            ' Single quotes are doubled so the text stays one SQL literal: typing O'12 produces
            ' the literal 'O''12'.
            TblInput = TblInput & " numerofatturaacquisto" & " = '" & Replace(NumeroFattura.Text, "'", "''") & "'"
            ' The record set is opened only to test whether any row matches; no field is read.
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Any matching row for this contact and invoice number raises the question, whatever
            ' its date or amount.
            If Not rrcd0.EOF() Then
                ' The warning is set in five languages before S_Ask is called, and its return
                ' value is the prompt text for MsgBox.
                ITA = "E' già stata registrata una fattura con lo stesso numero" & vbCrLf & "Vuoi registrare ugualmente ?"
                ENG = "Invoice number already exists, double it?"
                ESP = "Ya existe el número de la factura, el doble que?"
                POR = "Número da fatura já existe, duplicá-la?"
                FRA = "Numéro de facture existe déjà, le doubler?"
                ' Yes keeps the duplicate number and moves on to the date.
                If MsgBox(S_Ask(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    rrcd0.Close()
                    DataFattura.Focus()
                Else
                    rrcd0.Close()
                    ' Focus is sent back through BeginInvoke so it is applied after the Leave
                    ' event ends; focus set directly inside Leave can be lost to the focus change
                    ' already in progress.
                    Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(Sub() NumeroFattura.Focus()))
                    With NumeroFattura
                        ' Selects the number again so the user can retype it at once.
                        .Select(0, Len(.Text))
                    End With
                End If
            Else
                ' rrcd0 is closed in every branch, so later methods can open it again.
                rrcd0.Close()
            End If
        End If
    End Sub
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        ' Only the button that became checked clears the other two and reloads the combos; the
        ' CheckedChanged events raised by clearing them find Checked False and do nothing.
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            'CARICO IN ENTRAMBE LE COMBO I RENDICONTO
            CaricaDcBitem()
        End If
    End Sub
    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        ' Same mutual exclusion as Option10, seen from the second button.
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            'CARICO IN ENTRAMBE LE COMBO I RENDICONTO
            CaricaDcBitem()
        End If
    End Sub
    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        ' Same mutual exclusion as Option10, seen from the third button.
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            'CARICO IN ENTRAMBE LE COMBO I RENDICONTO
            CaricaDcBitem()
        End If
    End Sub
    Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            ' Handled stops the Enter key from reaching the text box before focus moves on to
            ' NrPr.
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
    Private Sub NrPr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NrPr.Enter
        With NrPr
            ' Selects the whole text on entry so typing replaces it.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Prepara_inserimento()
        ' Clears the account, group, contact and badge ids and the document fields before a new
        ' line is entered.
        C_Conto = 0
        C_IdGruppo_1 = 0
        C_Contatto = 0
        N_Badge = ""
        NrPr.Text = ""
        NumeroFattura.Text = ""
        DataFattura.Text = ""
        'SEDE COMPETENZA  SEDE ADMINISTRATIVA
        'PROGETTO UTILIZZATO PER IL RENDICONTO
        '************************************************************************
        'VERIFICO LA DOPPIA PRIMA NOTA SE ESISTE
        '***********************************************************************
        If IsNt(N_transizione) Then
            ' With no transaction number only the reset is done, and the reference badge below is
            ' not loaded.
            Exit Sub
        End If
        ' Reads the rows already saved for transaction N_transizione at branch Sede_Passaggio, so
        ' a new line takes the same header.
        sql = "select * from partitadoppia where numerotransazione = " & N_transizione & " and idsede = " & Sede_Passaggio
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Only the first row is read; its branches, project, currency, date and description
            ' become the defaults for the new line.
            If Not .EOF Then
                C_SedeCompetenza = .Fields("IdSedeCompetenza").Value
                C_progetto_2 = .Fields("idprogettorendiconto").Value
                Id_SedeAmm = .Fields("IdSedeAmm").Value
                C_Valuta = .Fields("IdValuta").Value
                ' The one transaction date fills the entry date, the report date and the invoice
                ' date.
                Data.Text = .Fields("dataTransazione").Value
                Data_report.Text = .Fields("dataTransazione").Value
                DataFattura.Text = Data_report.Text
                Description.Text = .Fields("Description").Value
            End If
            .Close()
        End With
        ' From here on errors are ignored, so a failed badge lookup leaves the caption as it was.
        On Error Resume Next
        'SE ARRIVATI TRAMITE RIGA DI RIFERIMENTO CARICO SUBITO BADGE E CODICE COGE DI RIFERIMENTO
        '*********************************************************************************************
        If Not IsNt(P_BadgeOri) Then
            N_Badge = P_BadgeOri
            ' The caption is the company name and the badge joined by a space, looked up in
            ' contatti by the badge value.
            BadgeAddebitato.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)
            '*********************************************************************************************
        End If
    End Sub
    Private Sub Leggi_partita_spesa()
        ' Reads the group of supplier C_fornitore_2 into C_IdGruppo_1.
        TblInput = "Select idgruppo from contatti where idcontatto = " & C_fornitore_2
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd0.EOF()
            ' Null groups are skipped and the last non-null value wins; with no rows C_IdGruppo_1
            ' keeps its earlier value, which Prepara_inserimento sets to 0.
            If Not IsNt(rrcd0.Fields("IdGruppo").Value) Then C_IdGruppo_1 = rrcd0.Fields("IdGruppo").Value
            rrcd0.MoveNext()
        End While

        ' The shared record sets are closed through Close_rrcd.
        Close_rrcd()
    End Sub
    Private Sub Salva_partita_spesa()
        ' Finds the macro class of group C_IdGruppo_1 in gruppicoge to decide whether the
        ' supplier's group must be written back.
        TblInput = "Select IDMacro from gruppicoge where idgruppo = " & C_IdGruppo_1
        rrcd10.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' From here any error jumps to Err_00, which still closes both record sets.
        On Error GoTo Err_00
        If (rrcd0.State And ObjectStateEnum.adStateOpen) <> 0 Then rrcd0.MoveFirst()
        ' Only macro 1 or 4 writes the group to the contact. If gruppicoge has no row, reading
        ' Fields raises an error and control goes to Err_00.
        If rrcd10.Fields("IdMacro").Value = 1 Or rrcd10.Fields("IdMacro").Value = 4 Then
            TblInput = "Select idgruppo from contatti where idcontatto = " & C_fornitore_2
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            While Not rrcd0.EOF()
                ' Each row of the contact gets C_IdGruppo_1, saved by one Update per row through
                ' the pessimistic lock.
                If Not IsNt(Me.C_IdGruppo_1) Then rrcd0.Fields("IdGruppo").Value = Me.C_IdGruppo_1
                rrcd0.Update()
                rrcd0.MoveNext()
            End While
        End If
' Reached both at the normal end and after an error, so cleanup is shared.
Err_00:
        rrcd10.Close()
        ' The state test is needed because rrcd0 is opened only in the macro 1 or 4 branch.
        If (rrcd0.State And ObjectStateEnum.adStateOpen) <> 0 Then rrcd0.Close()
    End Sub

    Private Sub TraduciFormS_partita_doppia_dd()
        ' Errors are ignored so that one failed caption does not stop the rest from being set.
        On Error Resume Next
        ' Codes EN, ES, PO and FR choose a language; any other value, empty included, falls to the
        ' Italian captions.
        Select Case Id_LinguaClient
            Case "EN"
                Frame1.Text = "Account to be credited"
                Frame4.Text = "Detailles"
                Label1.Text = "Only B.Items Project A---->Z"
                Label10.Text = "Project"
                Label11.Text = "Deb/Creditor"
                Label12.Text = "Currency"
                Label13.Text = "Pr.Nt."
                Label14.Text = "Fixed exchange"
                Label15.Text = "Euro"
                Label16.Text = "Balance"
                Label18.Text = "Doc. Number"
                Label19.Text = "Doc. Date"
                Label2.Text = "Credit account"
                Label20.Text = "Enter timetable automatically"
                Label21.Text = "Bookkeeping - Simple to Simple"
                Label22.Text = "Branch"
                Label24.Text = "Field"
                Label25.Text = "View: Digit B.Items"
                Label26.Text = "Clear filters"
                Label3.Text = "Description"
                Label4.Text = "Ref nr"
                Label5.Text = "Amount"
                Label6.Text = "Budget"
                Label7.Text = "Date"
                Label8.Text = "Report Date"
                Label9.Text = "Last Rcd. Number"

            Case "ES"
                Frame1.Text = "Cuenta C/partida"
                Frame4.Text = "Detalles"
                Label1.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label10.Text = "Proyecto"
                Label11.Text = "Deu/Acreedore"
                Label12.Text = "Moneda"
                Label13.Text = "Pr.Nt."
                Label14.Text = "Cambio fijo"
                Label15.Text = "Euro"
                Label16.Text = "Balanza"
                Label18.Text = "Doc. Número"
                Label19.Text = "Fecha Doc."
                Label2.Text = "Cuenta de crédito"
                Label20.Text = "Entrar Programación automáticamente"
                Label21.Text = "Contabilidad - Simple a simple"
                Label22.Text = "Rama Principal"
                Label24.Text = "Rama Adm."
                Label25.Text = "Ver: Dígito B.Artículos"
                Label26.Text = "Limpiar Filtros"
                Label3.Text = "Descripción"
                Label4.Text = "Ref nr"
                Label5.Text = "Importe"
                Label6.Text = "Presupuesto"
                Label7.Text = "Fecha"
                Label8.Text = "Informe Fecha"
                Label9.Text = "Último Número de inscripción."

            Case "PO"
                Frame1.Text = "Conta a ser creditada"
                Frame4.Text = "Detalhes"
                Label1.Text = "Somente B.Items Projeto A---->Z"
                Label10.Text = "Projeto"
                Label11.Text = "Cre/Devedores"
                Label12.Text = "Moeda"
                Label13.Text = "Pr.Nt."
                Label14.Text = "Câmbios fixo"
                Label15.Text = "Euro"
                Label16.Text = "Saldo Da Conta"
                Label18.Text = "Número Doc."
                Label19.Text = "Data Doc."
                Label2.Text = "Tendo em conta"
                Label20.Text = "Programação Calendario automática"
                Label21.Text = "Contabilidadde - Simples a simples"
                Label22.Text = "Filial Comp."
                Label24.Text = "Filial debitado"
                Label25.Text = "Visualizar: Dígito B.Itens"
                Label26.Text = "Limpar filtros"
                Label3.Text = "Descrição"
                Label4.Text = "Ref nr"
                Label5.Text = "Valor"
                Label6.Text = "Orçamento"
                Label7.Text = "Data"
                Label8.Text = "Data relatório"
                Label9.Text = "Último Número Reg."

            Case "FR"
                Frame1.Text = "Compte à créditer"
                Frame4.Text = "Détails"
                Label1.Text = "Uniquement le projet B.Items A---->Z"
                Label10.Text = "Projet"
                Label11.Text = "Déb/Créancier"
                Label12.Text = "Devise"
                Label13.Text = "Pr.Nt."
                Label14.Text = "Changer fixe"
                Label15.Text = "Euro"
                Label16.Text = "Solde du compte"
                Label18.Text = "Nombre Doc."
                Label19.Text = "Date de Doc."
                Label2.Text = "Ayant compte"
                Label20.Text = "Calendrier automatique"
                Label21.Text = "Comptabilisation - simples à simples"
                Label22.Text = "Branche Compétence"
                Label24.Text = "Branche Adm"
                ' ChrW(&HA0) is a non-breaking space, so the French spacing around the colon stays
                ' on one line.
                Label25.Text = "Vue" & ChrW(&HA0) & ":" & ChrW(&HA0) & "Chiffre B.Items"
                Label26.Text = "Effacer les filtres"
                Label3.Text = "Description"
                Label4.Text = "Ref nr"
                Label5.Text = "Montant"
                Label6.Text = "Budget"
                Label7.Text = "Date"
                Label8.Text = "Date du rapport"
                Label9.Text = "Dernière Nombre Reg."

            Case Else
                ' Italian is the default caption set for any language code not listed above.
                Frame1.Text = "Conto da accreditare"
                Frame4.Text = "Dettagli"
                Label1.Text = "Solo B.Items Progetto A---->Z"
                Label10.Text = "Progetto"
                Label11.Text = "Fornitore"
                Label12.Text = "Valuta"
                Label13.Text = "PR. Nt."
                Label14.Text = "Cambio Fisso"
                Label15.Text = "Euro"
                Label16.Text = "Saldo Conto"
                Label18.Text = "Numero Doc."
                Label19.Text = "Data Doc."
                Label2.Text = "Conto in Avere"
                Label20.Text = "Scadenziario Automatico"
                Label21.Text = "Contabilita - Semplice a semplice"
                Label22.Text = "Sede Competenza"
                Label24.Text = "Sede Secondaria"
                Label25.Text = "Visualizza: Digit B.Items"
                Label26.Text = "Rimuovi filtri"
                Label3.Text = "Descrizione movimento"
                Label4.Text = "Ref nr"
                Label5.Text = "Importo"
                Label6.Text = "Budget " & ChrW(&HA0) & " "
                Label7.Text = "Data"
                Label8.Text = "Data report"
                Label9.Text = "Ultimo Numero Reg. inserito"
        End Select
    End Sub
End Class
