' Records a currency exchange as accounting rows and handles the form's currency and language
' combos. SalvaRiga writes the bank deposit row, SalvaRigaOneri writes the bank-charges row (its
' euro amount is summed from partitadoppia), and SalvaRigaS writes the withdrawal row on the
' F_ContoTransfers account. Each save builds a query in the shared sql and NomeTabella variables,
' opens the shared recordset rrcd1 on cn, inserts or overwrites one row, then closes rrcd1 so the
' next save can reopen it. Choosing a currency stores its id in C_ValutaC, which both SalvaRiga
' and SalvaRigaOneri write as IdValuta, while choosing a language calls
' TraduciFormTransfersHQCambiaValutaIE to reset the captions.
Imports ADODB
Partial Friend Class TransfersHQCambiaValutaIE
	Inherits System.Windows.Forms.Form
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
	Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Frame7 As System.Windows.Forms.GroupBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label

    ''' <summary>
    ''' Commits the chosen currency: its id goes into C_ValutaC as a Double, the box shows the
    ''' item's display text, and focus moves on to grossbirr.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        ' If CDbl fails on the selected value, the assignment never happens, so C_ValutaC keeps
        ' its earlier currency and the error is silently dropped at canc.
        On Error GoTo canc
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub

        C_ValutaC = CDbl(DataCombo2.SelectedValue)

        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        grossbirr.Focus()
        Exit Sub
        '-- Tento di selezionare una valuta di cambio
canc:
    End Sub
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        ' Enter (13) or Tab (9) moves focus to grossbirr, but only once IsNt(C_ValutaC) is false;
        ' otherwise focus stays on the combo.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_ValutaC) Then grossbirr.Focus()
        End If
    End Sub


    ''' <summary>
    ''' On entry the box shows the text CaricaValore returns for table valute, column descrizione,
    ''' key id = C_ValutaC, so it reflects the stored currency rather than whatever was last typed.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        On Error GoTo canc
        DataCombo2.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaC)
        With DataCombo2
            ' Selecting the whole text lets the first keystroke replace it.
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With
        Exit Sub
canc:
    End Sub

    ''' <summary>
    ''' Writes the bank-side row for the transaction in Numerotransazione_C, with nothing saved when
    ''' the number or the exchange rate is blank.
    ''' </summary>
    Private Sub SalvaRiga()
        If IsNt(Numerotransazione_C.Text) Then Exit Sub
        If IsNt(ExchangeRate_C.Text) Then Exit Sub
        ' The text boxes are converted by VB's late-bound division. Example: received 1000 at rate
        ' 1.25 gives C_received 800.00. A rate of 0 gives Infinity, which CDec cannot convert, and
        ' since this method has no error handler the exception reaches the caller.
        C_received = CDec(Math.Round(received.Text / ExchangeRate_C.Text, 2))
        C_received = Math.Round(C_received, 2)

        ' Adding 0 to each text forces numeric addition; joining the two Text values directly with
        ' + would concatenate the strings. Example: 790 + 15 gives C_Transferred 805, so C_bank =
        ' 805 - 800 = 5.
        C_Transferred = CDec(Math.Round((CambiatiInforEuro.Text + 0) + (DiffCambioCambiati.Text + 0), 2))
        C_bank = Math.Round(C_Transferred - C_received, 2)
        ' With no bank charges the deposit is the full transferred amount and C_bank is 0, so in
        ' the example C_received becomes 805.
        If IsNt(Bankcharges.Text) Then
            C_received = C_Transferred
            C_bank = 0
        End If


        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        ' Excluding C_ContoSpese_C keeps the charges row written by SalvaRigaOneri out of this
        ' match, so only the bank row for this transaction and branch can be found.
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione_C.Text) & " and idsede = " & Id_SedeGlobale
        sql = sql & vbCrLf & " and not idconto = " & C_ContoSpese_C


        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rrcd1
            ' With no match, a new row is added and keyed by transaction number and branch.
            ' Otherwise the first matching row is overwritten, so saving again updates the row
            ' instead of adding a second one.
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_C.Text
                .Fields("idsede").Value = Id_SedeGlobale
            End If

            .Fields("IdSedeAmm").Value = C_SedeAmm


            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text

            ' The row debits C_ContoBanca_C with F_ContoTransfers as counterpart account. That
            ' counterpart is also what keeps this row out of the match in SalvaRigaOneri.
            .Fields("idconto").Value = C_ContoBanca_C
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_ValutaC
            .Fields("importodepositi").Value = received.Text
            .Fields("eurodepositi").Value = C_received

            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0
            ' For currency 1001 only the euro amount is kept, and the amount in currency is
            ' zeroed. Because importodepositi is then 0, the sign check below leaves a negative
            ' eurodepositi in the deposit column.
            If C_ValutaC = 1001 Then
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = C_received
                .Fields("importodepositi").Value = 0
            End If

            ' A negative deposit is moved to the withdrawal columns with its sign flipped.
            ' Example: importodepositi -50 and eurodepositi -40 become importoprelievi 50 and
            ' europrelievi 40, with both deposit columns set to 0.
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
            End If
            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = C_progetto_Crendiconto_C
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C

            .Fields("IDContoCp").Value = F_ContoTransfers()
            ' IdGruppo comes from Conto_Collegato applied to the account set above, so it follows
            ' any change to idconto.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C


            ' Update must run before Close, or the edits on rrcd1 are discarded. Closing also
            ' frees rrcd1 for the next save routine that opens it.
            .Update()
            .Close()
        End With

    End Sub

    Private Sub TransfersHQCambiaValutaIE_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


    End Sub

    ''' <summary>
    ''' Writes the bank-charges row. It is skipped when the transaction number or Bankcharges is
    ''' blank.
    ''' </summary>
    Private Sub SalvaRigaOneri()
        ' The charge amount defaults to 0 when the sum query finds no rows or returns NULL.
        Dim speseeuro As Decimal
        If IsNt(Numerotransazione_C.Text) Then Exit Sub
        If IsNt(Bankcharges.Text) Then Exit Sub
        ' The charge in euro is the sum of europrelievi minus eurodepositi over this transaction's
        ' rows on the transfers and bank accounts. Example: a transfers row with 805 withdrawn and
        ' a bank row with 800 deposited give speseeuro 5.
        sql = "select sum(europrelievi-eurodepositi) as speseeuro from partitadoppia where "

        sql = sql & vbCrLf & "  numerotransazione = " & Val(Numerotransazione_C.Text) & " and idsede = " & Id_SedeGlobale
        sql = sql & vbCrLf & " and  (idconto = " & F_ContoTransfers() & " or idconto = " & C_ContoBanca_C & ")"
        ' From here on, any error jumps to canc, and the sub ends without saving.
        On Error GoTo canc
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd20.EOF Then
            If Not IsNt(rrcd20.Fields("speseeuro").Value) Then
                speseeuro = rrcd20.Fields("speseeuro").Value
            End If
        End If
        rrcd20.Close()
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella & " where numerotransazione = " & Val(Numerotransazione_C.Text) & " and idsede = " & Id_SedeGlobale
        ' Excluding rows whose account or counterpart is F_ContoTransfers leaves out the bank row
        ' from SalvaRiga and the transfers row from SalvaRigaS. Only the charges row can match.
        sql = sql & vbCrLf & " and not idconto = " & F_ContoTransfers() & " and not idcontocp = " & F_ContoTransfers()


        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rrcd1

            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_C.Text
                .Fields("idsede").Value = Id_SedeGlobale
            End If

            .Fields("IdSedeAmm").Value = C_SedeAmm

            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            ' The charges row puts C_ContoSpese_C against the bank account as counterpart. The
            ' amount in currency is whatever Bankcharges holds, and the euro amount is the
            ' computed speseeuro.
            .Fields("idconto").Value = C_ContoSpese_C
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_ValutaC
            .Fields("importodepositi").Value = Bankcharges.Text
            .Fields("eurodepositi").Value = speseeuro


            ' For currency 1001 the amount in currency is zeroed and only speseeuro is kept,
            ' matching what SalvaRiga does.
            If C_ValutaC = 1001 Then
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = speseeuro
            End If

            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0

            ' A negative charge is flipped into the withdrawal columns, so a -5 in importodepositi
            ' becomes 5 in importoprelievi. For currency 1001 importodepositi is 0 here, so no
            ' flip happens.
            If .Fields("importodepositi").Value < 0 Then
                .Fields("Description").Value = Descrizione.Text
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
            End If
            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = C_progetto_Crendiconto_C
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C


            .Fields("IDContoCp").Value = C_ContoBanca_C
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C

            .Update()
            .Close()
        End With
canc:
    End Sub

    ''' <summary>
    ''' Writes the transfers-account withdrawal row for the transaction in Numerotransazione_S.
    ''' Unlike the other two saves, its lookup filters on no account, so it overwrites the first row
    ''' with that number and branch.
    ''' </summary>
    Private Sub SalvaRigaS()

        If IsNt(Numerotransazione_S.Text) Then Exit Sub
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione_S.Text) & " and idsede = " & Id_SedeGlobale

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rrcd1

            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_S.Text
                .Fields("idsede").Value = Id_SedeGlobale
            End If

            .Fields("IdSedeAmm").Value = C_SedeAmm

            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text

            ' The account and counterpart here are the reverse of SalvaRiga's row:
            ' F_ContoTransfers is the account and C_contobanca the counterpart. The currency is
            ' C_ValutaSC and the branch C_SedeC.
            .Fields("idconto").Value = F_ContoTransfers()
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_ValutaSC
            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0

            ' The amount in currency comes from AmountInCurrency and the euro amount from
            ' NetTransferred. Both are written as withdrawals, with the deposit columns at 0.
            .Fields("importoprelievi").Value = AmountInCurrency.Text
            .Fields("europrelievi").Value = NetTransferred.Text

            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
            End If
            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = C_ProgettoRendiconto
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            .Fields("IDContoCp").Value = C_contobanca
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeC


            .Update()
            .Close()
        End With

    End Sub


    ''' <summary>
    ''' An empty selection is ignored. Otherwise the language combo hides itself and the captions
    ''' are rebuilt.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text = "" Then Exit Sub
        ComboLingua.Visible = False

        Call TraduciFormTransfersHQCambiaValutaIE()
    End Sub

    ''' <summary>
    ''' The list is cleared before refilling, so entering the combo again does not duplicate EN, ES
    ''' and IT. The text is then preset from F_Lingua("").
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error GoTo canc
        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With
        ComboLingua.Text = F_Lingua("")
        With ComboLingua
            ' The whole text is selected so typing replaces the preset language.
            ComboLingua.Select(0, Len(ComboLingua.Text))
        End With
canc:
    End Sub


    ''' <summary>
    ''' Enter or Tab applies the typed language the same way a list selection does, and an empty
    ''' text is ignored.
    ''' </summary>
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            If ComboLingua.Text = "" Then Exit Sub

            ComboLingua.Visible = False
            Call TraduciFormTransfersHQCambiaValutaIE()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)

        ' A key code of 0 marks the event handled, so the combo does not process that character.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    '---- traduzione della form
    Private Sub TraduciFormTransfersHQCambiaValutaIE()
        ' Errors while setting captions jump to canc, so a failure leaves the remaining captions
        ' as they were.
        On Error GoTo canc


        ' Id_LinguaClient picks the caption set. Codes other than EN, ES, PO and FR fall to Case
        ' Else, and that includes the IT offered in ComboLingua.
        Select Case Id_LinguaClient

            Case "EN"
                ' Each branch also overwrites Descrizione with a default description, replacing
                ' any text typed before the language was applied.
                Descrizione.Text = "Change of currency"
                Frame5.Text = "Change"
                Frame7.Text = "Currency received"

                Label1.Text = "Date"
                Label10.Text = "Field"
                Label11.Text = "Field"

                Label12.Text = "Exchange Rate"
                Label13.Text = "Account"
                Label14.Text = "Debit to"
                Label16.Text = "Project"
                Label17.Text = "Net received"
                Label18.Text = "Local Expenditure"
                Label19.Text = "Exchange Rate"
                Label2.Text = "Project"
                Label20.Text = "Received"
                Label21.Text = "Exchange of currency"
                Label22.Text = "Branch"
                Label23.Text = "Currency"
                Label24.Text = "Expenditure"
                Label25.Text = "Credit to"
                Label26.Text = "Rkd Nr."
                Label3.Text = "Branch"
                Label30.Text = "Change difference"
                Label31.Text = "Difference"
                Label32.Text = "InforEuro F10"
                Label4.Text = "Currency"
                Label5.Text = "Description"
                Label6.Text = "Amount in Currency"
                Label7.Text = "Use InforEuro"
                Label8.Text = "Contra Value in €"
                Label9.Text = "Contra Value LiFo  in €"

            Case "ES"
                Descrizione.Text = "Cambio de moneda"
                Frame5.Text = "Cambiar"
                Frame7.Text = "Moneda recibida"
                Label1.Text = "Fecha"
                Label10.Text = "Oficina cargado"
                Label11.Text = "Oficina cargado"
                Label12.Text = "T. de cambio"
                Label13.Text = "Conta"
                Label14.Text = "Débito para"
                Label16.Text = "Projeto"
                Label17.Text = "Neta recibida"
                Label18.Text = "Gasto local"
                Label19.Text = "T. de cambio"
                Label2.Text = "Projeto"
                Label20.Text = "Recebido"
                Label21.Text = "Troca de moeda"
                Label22.Text = " Filial"
                Label23.Text = "Moeda"
                Label24.Text = "Gasto"
                Label25.Text = "Crédito para"
                Label26.Text = "Rkd Nº."
                Label3.Text = " Filial"
                Label30.Text = "Diferença Cambio"
                Label31.Text = "Diferencia"
                Label32.Text = "InfoEuro F10"
                Label4.Text = "Moeda"
                Label5.Text = "Descripción"
                Label6.Text = "Valor em moeda"
                Label7.Text = "Utilize o InfoEuro"
                Label8.Text = "Contravalor en €"
                Label9.Text = "Valor Contra LiFo en €"

            Case "PO"

                Descrizione.Text = "Cambio de moneda"
                Frame5.Text = "Cambiar"
                Frame7.Text = "Moeda recebida"
                Label1.Text = "Data"
                Label10.Text = "Filial debitado"
                Label11.Text = "Filial debitado"
                Label12.Text = "Taxa de câmbio"
                Label13.Text = "Cuenta"
                Label14.Text = "Débito a"
                Label16.Text = "Proyecto"
                Label17.Text = "Líquido recebido"
                Label18.Text = "Despesas Locais"
                Label19.Text = "Taxa de câmbio"
                Label2.Text = "Proyecto"
                Label20.Text = "Recibió"
                Label21.Text = "Cambio de moneda"
                Label22.Text = "Rama"
                Label23.Text = "Divisa"
                Label24.Text = "Despesa"
                Label25.Text = "Crédito a"
                Label26.Text = "Rkd Nr."
                Label3.Text = "Rama"
                Label30.Text = "Diferencia Cambio"
                Label31.Text = "Diferença"
                Label32.Text = "InfoEuro F10"
                Label4.Text = "Divisa"
                Label5.Text = "Descrição"
                Label6.Text = "Cantidad en moneda"
                Label7.Text = "Utilice InfoEuro"
                Label8.Text = "Contra Valor em €"
                Label9.Text = "Contra Valor LiFo em €"

            Case "FR"
                Descrizione.Text = "Changement de devise"
                Frame5.Text = "Changement"
                Frame7.Text = "Devise reçue"
                Label1.Text = "Date"
                Label10.Text = "Branche débité"
                Label11.Text = "Branche débité"
                Label12.Text = "Taux de change"
                Label13.Text = "Compte"
                Label14.Text = "Débit à"
                Label16.Text = "Projet"
                Label17.Text = "Net reçu"
                Label18.Text = "Dépenses locales"
                Label19.Text = "Taux de change"
                Label2.Text = "Projet"
                Label20.Text = "Reçu"
                Label21.Text = "Échange de devises"
                Label22.Text = "Oficine"
                Label23.Text = "Devise"
                Label24.Text = "Dépense"
                Label25.Text = "Crédit à"
                Label26.Text = "Numéro de série"
                Label3.Text = "Oficine"
                Label30.Text = "Différence Changem."
                Label31.Text = "Différence"
                Label32.Text = "InforEuro F10"
                Label4.Text = "Devise"
                Label5.Text = "Description"
                Label6.Text = "Montant en devise"
                Label7.Text = "Utiliser InforEuro"
                Label8.Text = "Contre-valeur en €"
                Label9.Text = "Contre-valeur LiFo en €"

            Case Else
                ' The default branch sets Italian captions with some English labels mixed in.
                Descrizione.Text = "Cambio Valuta"
                Frame5.Text = "Cambio"
                Frame7.Text = "Valuta Ricevuta"
                Label1.Text = "Data"
                Label10.Text = "Field"
                Label11.Text = "Field"
                Label12.Text = "Tasso di Cambio"
                Label13.Text = "Conto"
                Label14.Text = "Addeb. A"
                Label16.Text = "Progetto"
                Label17.Text = "Netto Ricevuto"
                Label18.Text = "Oneri Locali"
                Label19.Text = "Tasso di Cambio"
                Label2.Text = "Progetto"
                Label20.Text = "Received"
                Label21.Text = "Cambi Valuta"
                Label22.Text = "Sede"
                Label23.Text = "Valuta"
                Label24.Text = "Oneri"
                Label25.Text = "Accredita a"
                Label26.Text = "Rkd Nr."
                Label3.Text = "Sede"
                Label30.Text = "Diff.Cambio"
                Label31.Text = "Difference"
                Label32.Text = "InforEuro F10"
                Label4.Text = "Valuta"
                Label5.Text = "Description"
                Label6.Text = "Importo in Currency"
                Label7.Text = "Use InforEuro"
                Label8.Text = "Contra Value in €"
                Label9.Text = "Contra Value LiFo  in €"


        End Select


        Exit Sub
canc:


    End Sub
End Class
