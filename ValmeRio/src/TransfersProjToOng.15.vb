' Handles input on a transfer form and writes its accounting lines into a scratch table named
' InserimentoProgetto followed by Controlla_stringa(NomePc), so each workstation edits its own
' copy. The two combo boxes store the chosen currency and contact in shared variables and move
' focus onward. The three save routines read those variables, the form's text boxes and the
' account ids to build a bank line, a charges line and a transfers line. Each save routine finds
' an existing row by transaction number and branch or appends one, overwrites its columns, then
' calls Update and Close on the shared rrcd1 recordset so the next routine can open it. A last
' routine sets the captions for the client language.
Imports ADODB
Partial Public Class TransfersProjToOng
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when the user commits a currency choice. The selected value becomes the shared
    ''' C_ValutaC, which SalvaRiga and SalvaRigaOneri write as IdValuta, and the box text is reset
    ''' to the item's display text; with no selection nothing changes.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(eventSender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted

        If DataCombo2.SelectedValue Is Nothing Then Exit Sub

        C_ValutaC = CDbl(DataCombo2.SelectedValue)
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        ' For currency id 1001 the InforEuro box is filled from the net transferred amount, so
        ' SalvaRiga later takes C_Transferred from the same value the user sees as net
        ' transferred.
        If C_ValutaC = 1001 Then
            CambiatiInforEuro.Text = NetTransferred.Text
        End If
        grossbirr.Focus()
    End Sub

    ''' <summary>
    ''' Lets Enter (13) or Tab (9) confirm the currency already held in C_ValutaC without
    ''' reselecting it, and Handled keeps the key from reaching the combo box. If IsNt flags
    ''' C_ValutaC, focus stays here so a currency must be picked first.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo2.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(C_ValutaC) Then
                If C_ValutaC = 1001 Then

                    CambiatiInforEuro.Text = NetTransferred.Text
                End If

                grossbirr.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the chosen contact in C_Contatto. Command1 is enabled and focused only once
    ''' C_ContoSpese_C passes the IsNt check.
    ''' </summary>
    Private Sub DataCombo4_SelectionChangeCommitted(eventSender As Object, e As EventArgs) Handles DataCombo4.SelectionChangeCommitted

        If DataCombo4.SelectedValue Is Nothing Then Exit Sub
        C_Contatto = CDbl(DataCombo4.SelectedValue)
        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)

        If Not IsNt(C_ContoSpese_C) Then
            Me.Command1.Enabled = True
            Me.Command1.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Entering the box gives the same shortcut: once an expense account is set, focus jumps
    ''' straight on to Command1.
    ''' </summary>
    Private Sub DataCombo4_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo4.Enter
        If Not IsNt(C_ContoSpese_C) Then
            Me.Command1.Enabled = True
            Me.Command1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Only Enter (13) is caught here, unlike the currency box, which also takes Tab.
    ''' </summary>
    Private Sub DataCombo4_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo4.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            ' Any error from enabling or focusing Command1 is ignored, so the key press ends
            ' without an exception.
            On Error Resume Next
            If Not IsNt(C_ContoSpese_C) Then
                Me.Command1.Enabled = True
                Me.Command1.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the bank-account line of the incoming transfer. The local amount actually received
    ''' goes to idconto C_ContoBanca_C, its euro value goes to eurodepositi, and the transfers
    ''' account is the counterpart. C_received, C_Transferred and C_bank are left set in shared
    ''' state.
    ''' </summary>
    Private Sub SalvaRiga()

        ' Nothing is saved without a transaction number, which keys the row.
        If IsNt(Numerotransazione_C.Text) Then Exit Sub
        ' When no branch was passed in, Id_SedeGlobale is used, and the value stays in
        ' Sede_Passaggio for the later save routines.
        If IsNt(Sede_Passaggio) Then
            Sede_Passaggio = Id_SedeGlobale
        End If
        ' The exchange rate is the divisor below, so an empty rate ends the save before any row is
        ' touched.
        If IsNt(ExchangeRate_C.Text) Then Exit Sub
        ' The net currency received is gross minus charges, for example 1000 - 25 = 975. Empty
        ' charges count as 0; otherwise both boxes must hold numbers here, because CDbl raises an
        ' exception on text it cannot parse.
        received.Text = CDbl(grossbirr.Text) + 0 - (If(IsNt(Bankcharges.Text), 0, CDbl(Bankcharges.Text)) + 0)
        ' Euro value of the received amount: 975 at a rate of 1.3 gives 750.00 after rounding to
        ' two decimals.
        C_received = CDbl(received.Text) / CDbl(ExchangeRate_C.Text)
        C_received = Math.Round(C_received, 2)
        ' C_Transferred comes from the InforEuro box, and C_bank is the euro gap between sent and
        ' received, for example 760.00 - 750.00 = 10.00. CambiatiInforEuro must hold a number here
        ' or CDbl throws.
        C_Transferred = Math.Round(CDbl(CambiatiInforEuro.Text), 2)
        C_bank = C_Transferred - C_received

        ' Without charges the received euro amount is set equal to the transferred amount, so
        ' C_bank is 0 whatever the rate gave.
        If IsNt(Bankcharges.Text) Then
            C_received = C_Transferred
            C_bank = 0
        End If
        If IsNt(Bankcharges.Text) Then
            C_received = C_Transferred
            C_bank = 0
        End If
        ' For currency 1001 C_bank is instead the gap in local currency, which by the formula
        ' above equals the charges: 1000 - 975 = 25.
        If C_ValutaC = 1001 Then C_bank = CDbl(grossbirr.Text) + 0 - (CDbl(received.Text) + 0)

        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella
        sql = sql & " where numerotransazione  = " & Val(Numerotransazione_C.Text)
        sql = sql & " and idsede = " & Sede_Passaggio
        ' Excluding the expense account keeps this query from picking up the charges row that
        ' SalvaRigaOneri writes for the same transaction and branch.
        sql = sql & vbCrLf & " and not idconto = " & C_ContoSpese_C

        ' Opens with a keyset cursor and optimistic locking so the row can be added or edited and
        ' saved with Update. rrcd1 is shared with the other save routines and must be closed
        ' before it is opened again, because ADO will not open a recordset that is already open.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rrcd1
            ' With no matching row a new one is appended and its key columns are set. With a
            ' match, the first matching row is overwritten, so saving twice does not add a second
            ' bank line.
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_C.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If
            ' From here every column is rewritten, whether the row is new or existing.
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text

            .Fields("idconto").Value = C_ContoBanca_C


            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Description.Text
            .Fields("IdValuta").Value = C_ValutaC

            ' The local amount and its euro value go to the deposit side first. Withdrawals are
            ' cleared and are filled only by the sign check below.
            .Fields("importodepositi").Value = received.Text
            .Fields("eurodepositi").Value = C_received


            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0

            ' For currency 1001 only the euro column keeps a value and the local deposit is set to
            ' zero.
            If C_ValutaC = 1001 Then
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = C_received
                .Fields("importodepositi").Value = 0
            End If
            ' A negative received amount is moved to the withdrawal side with its sign flipped:
            ' importodepositi -50 becomes importoprelievi 50, and both deposit columns become 0.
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
            .Fields("idsede").Value = Sede_Passaggio
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C

            ' The transfers account is recorded as counterpart, and IdGruppo is looked up from the
            ' account just written to idconto.
            .Fields("IDContoCp").Value = F_ContoTransfers()
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            ' con l'introduzione delle sedi competenza si tiene conto di quale filiale porta localmente il progetto
            ' per poter addebitare alla corretta sede eventuali spese
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            ' Update writes the row and Close frees rrcd1 for the next routine.
            .Update()

            .Close()


        End With
    End Sub
    ''' <summary>
    ''' Writes the bank charges line. idconto is the expense account C_ContoSpese_C and the
    ''' counterpart is the bank account. The local amount comes from Bankcharges and the euro amount
    ''' from what is already booked in partitadoppia for this transaction.
    ''' </summary>
    Private Sub SalvaRigaOneri()
        ' Euro value of the charges; as a Decimal it starts at 0 and stays 0 unless the query
        ' below returns a value.
        Dim SpeseEuro As Decimal
        If IsNt(Numerotransazione_C.Text) Then Exit Sub
        If IsNt(Sede_Passaggio) Then
            Sede_Passaggio = Id_SedeGlobale
        End If
        ' With no charges entered, no charges line is written or updated.
        If IsNt(Bankcharges.Text) Then Exit Sub
        ' modifica 3.12.06
        sql = "select sum(europrelievi-eurodepositi) as speseeuro from partitadoppia where "
        ' The euro charges are the net withdrawal on the transfers and bank accounts for this
        ' transaction number and branch, so 760 withdrawn and 750 deposited give 10.
        sql = sql & vbCrLf & "  numerotransazione = " & Val(Numerotransazione_C.Text) & " and idsede = " & Sede_Passaggio
        ' selezione del conto transfers o del conto banca dove sono contabilizzati gli oneri
        sql = sql & vbCrLf & " and  (idconto = " & F_ContoTransfers() & " or idconto = " & C_ContoBanca_C & ")"

        ' From here on, any runtime error closes the open recordsets and is passed on to the
        ' caller.
        On Error GoTo err_openRsTemp

        ' rrcd20 is read once and closed right away. The handler checks its State so it is never
        ' closed twice.
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd20.EOF Then
            ' SUM yields NULL when no row matches, and that case is skipped rather than assigned
            ' to the Decimal.
            If Not IsNt(rrcd20.Fields("speseeuro").Value) Then
                SpeseEuro = rrcd20.Fields("speseeuro").Value
            End If
        End If
        rrcd20.Close()


        ' fine modifica
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        ' The wanted row is the one on neither side of the transfers account. SalvaRiga's bank
        ' line has that account as IDContoCp and SalvaRigaS's line has it as idconto, so both are
        ' excluded and the charges row is found again on a second save.
        sql = "select * from " & NomeTabella & " where numerotransazione = " & Val(Numerotransazione_C.Text)
        sql = sql & " and idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " and not idconto = " & F_ContoTransfers()
        sql = sql & " and not idcontocp = " & F_ContoTransfers()

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rrcd1
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_C.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text

            ' The expense account is debited here, with the bank account set as counterpart
            ' further down.
            .Fields("idconto").Value = C_ContoSpese_C


            .Fields("idContatto").Value = 0
            ' Only the first 50 characters of the description are kept after the Oneri prefix.
            .Fields("Description").Value = "Oneri " & Strings.Left(Description.Text, 50)
            .Fields("IdValuta").Value = C_ValutaC

            ' The Bankcharges text goes to the local column and SpeseEuro to the euro column. For
            ' currency 1001 the local column is zeroed and only the euro value stays.
            .Fields("importodepositi").Value = Bankcharges.Text
            .Fields("eurodepositi").Value = SpeseEuro
            If C_ValutaC = 1001 Then
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = SpeseEuro
            End If

            ' Withdrawals are cleared after the deposit columns are set, so the sign check below
            ' is the only step that fills them.
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0

            ' Negative charges are moved to the withdrawal side as in SalvaRiga, so -25 becomes
            ' importoprelievi 25. The description then drops its Oneri prefix and takes the full
            ' text.
            If .Fields("importodepositi").Value < 0 Then
                .Fields("Description").Value = Description.Text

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
            .Fields("idsede").Value = Sede_Passaggio
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C

            .Fields("IDContoCp").Value = C_ContoBanca_C
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            ' con l'introduzione delle sedi competenza si tiene conto di quale filiale porta localmente il progetto
            ' per poter addebitare alla corretta sede eventuali spese
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            .Update()

            .Close()


        End With
        ' Normal exit; without it, control would fall into the error handler.
        Exit Sub
err_openRsTemp:
        ' The exception is captured before cleanup, because the Close and CancelUpdate calls below
        ' could replace the pending error information.
        Dim errOneri As Exception = Err.GetException()
        If rrcd20.State <> ObjectStateEnum.adStateClosed Then rrcd20.Close()
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            ' A pending AddNew or edit is cancelled first, because ADO raises an error when Close
            ' is called during an edit in immediate update mode.
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        ' Rethrowing passes the original exception to the caller after both recordsets are closed.
        Throw errOneri
    End Sub
    ''' <summary>
    ''' Writes the paying side of the transfer under the second transaction number. The transfers
    ''' account gets AmountInCurrency as local withdrawal and NetTransferred as euro withdrawal,
    ''' with C_contobanca as counterpart.
    ''' </summary>
    Private Sub SalvaRigaS()
        ' Keyed on Numerotransazione_S rather than Numerotransazione_C; an empty value saves
        ' nothing.
        If IsNt(Numerotransazione_S.Text) Then Exit Sub
        If IsNt(Sede_Passaggio) Then
            Sede_Passaggio = Id_SedeGlobale
        End If


        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        ' Unlike the other two save routines there is no account filter, so any existing row with
        ' this number and branch is overwritten.
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione_S.Text)
        sql = sql & " and idsede = " & Sede_Passaggio


        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rrcd1
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_S.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text

            .Fields("idconto").Value = F_ContoTransfers()


            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Description.Text
            ' Currency, project and competence branch come from this side's own variables
            ' (C_ValutaSC, C_ProgettoRendiconto, C_SedeC), not from the ones SalvaRiga uses.
            .Fields("IdValuta").Value = C_ValutaSC

            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0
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
            .Fields("idsede").Value = Sede_Passaggio
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            .Fields("IDContoCp").Value = C_contobanca
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeC
            ' Update, then Close, leaving rrcd1 free as the other save routines do.
            .Update()
            .Close()


        End With

    End Sub

    ''' <summary>
    ''' Sets each frame and label caption from Id_LinguaClient. EN, ES, PO and FR have their own
    ''' texts, and any other value, including an unset one, falls through to the Italian texts in
    ''' Case Else.
    ''' </summary>
    Private Sub TraduciFormTransfersProjToOng()
        ' A failing assignment is skipped and the next caption is still set.
        On Error Resume Next


        Select Case Id_LinguaClient
            Case "EN"
                Frame5.Text = "Payment"
                Frame7.Text = "Income"
                Label1.Text = "Date"
                Label10.Text = "Field"
                Label11.Text = "Field"
                Label12.Text = "Exchange Rate"
                Label13.Text = "Accounts Payables/Receivables"
                Label14.Text = "Debit account"
                Label15.Text = "Contravalue FiFo in €"
                Label16.Text = "Project"
                Label17.Text = "Net received"
                Label18.Text = "Expenses"
                Label19.Text = "Exch. Rate"
                Label2.Text = "Project"
                Label20.Text = "Cashed"
                Label21.Text = "Reimbursement to Ong advanced expenditures"
                Label22.Text = "Branch"
                Label23.Text = "Currency"
                Label24.Text = "Expenses"
                Label25.Text = "Income Credit"
                Label26.Text = "Rkd Nr."
                Label27.Text = "Donor"
                Label3.Text = "Branch"
                Label30.Text = "Exchange difference"
                Label31.Text = "Exchange Diff."
                Label32.Text = "InforEuro"
                Label4.Text = "Currency"
                Label6.Text = "Amount in Currency"
                Label7.Text = "Use InforEuro"
                Label8.Text = "Value in €"
                Label9.Text = "Description"
            Case "ES"
                Frame5.Text = "Pago"
                Frame7.Text = "Ingresos"
                Label1.Text = "Fecha"
                Label10.Text = "Rama"
                Label11.Text = "Rama"
                Label12.Text = "T. de cambio"
                Label13.Text = "Cuentas por pagar/cobrar"
                Label14.Text = "Cuenta de débito"
                Label15.Text = "Contravalor FiFo em €"
                Label16.Text = "Proyecto"
                Label17.Text = "Neta recibida"
                Label18.Text = "Gastos Local"
                Label19.Text = "Tasa cambio"
                Label2.Text = "Proyecto"
                Label20.Text = "Cobrado"
                Label21.Text = "Reembolso para Ong exp avançado."
                Label22.Text = "Rama"
                Label23.Text = "Moneda"
                Label24.Text = "Gastos Local"
                Label25.Text = "Crédito por Ingreso"
                Label26.Text = "Rkd Nº."
                Label27.Text = "Donante"
                Label3.Text = "Rama"
                Label30.Text = "Diferencia de cambio"
                Label31.Text = "Diferencia C."
                Label32.Text = "InforEuro"
                Label4.Text = "Moneda"
                Label6.Text = "Monto en moneda"
                Label7.Text = "Uso InforEuro"
                Label8.Text = "Valor en €"
                Label9.Text = "Descripción"
            Case "PO"
                Frame5.Text = "Pago"
                Frame7.Text = "Renda"
                Label1.Text = "Data"
                Label10.Text = "Filial"
                Label11.Text = "Filial"
                Label12.Text = "Taxa de câmbio"
                Label13.Text = "Contas a pagar/receber"
                Label14.Text = "Débito em conta"
                Label15.Text = "Contravalor FiFo en €"
                Label16.Text = "Projeto"
                Label17.Text = "Líquido recebido"
                Label18.Text = "Despesas Local"
                Label19.Text = "Taxa de câmbio"
                Label2.Text = "Projeto"
                Label20.Text = "Sacado"
                Label21.Text = "Reembolso a Ong pago anticipados"
                Label22.Text = "Filial"
                Label23.Text = "Moeda"
                Label24.Text = "Despesas Local"
                Label25.Text = "Contabilização de crédito"
                Label26.Text = "Rkd Nr."
                Label27.Text = "Doador"
                Label3.Text = "Filial"
                Label30.Text = "Diferença de câmbio"
                Label31.Text = "Diferença de c."
                Label32.Text = "InforEuro"
                Label4.Text = "Moeda"
                Label6.Text = "Montante em moeda"
                Label7.Text = "Use InforEuro"
                Label8.Text = "Valor em €"
                Label9.Text = "Descrição"
            Case "FR"
                Frame5.Text = "Paie"
                Frame7.Text = "Revenu"
                Label1.Text = "Date"
                Label10.Text = "Branche"
                Label11.Text = "Branche"
                Label12.Text = "Taux de change"
                Label13.Text = "Créditeurs/créances"
                Label14.Text = "Compte à débiter"
                Label15.Text = "Contrevaleur FiFo en €"
                Label16.Text = "Projet"
                Label17.Text = "Net reçu"
                Label18.Text = "Dépenses Loco"
                Label19.Text = "Taux de change"
                Label2.Text = "Projet"
                Label20.Text = "Collection"
                Label21.Text = "Remboursement à Ong avancé exp."
                Label22.Text = "Branche"
                Label23.Text = "Devise"
                Label24.Text = "Dépenses Loco"
                Label25.Text = "Compte créditant"
                Label26.Text = "Numéro de série"
                Label27.Text = "Donateur"
                Label3.Text = "Branche"
                Label30.Text = "L'écart de change"
                Label31.Text = "Contrairement C."
                Label32.Text = "InforEuro"
                Label4.Text = "Devise"
                Label6.Text = "Montant en devise"
                Label7.Text = "Utilisez InforEuro"
                Label8.Text = "Valeur en €"
                Label9.Text = "Description"
            Case Else
                Frame5.Text = "Pagamento"
                Frame7.Text = "Introito"
                Label1.Text = "Data"
                Label10.Text = "Sede Amm."
                Label11.Text = "Sede Amm."
                Label12.Text = "Tasso di Cambio"
                Label13.Text = "Conti Debiti/Crediti"
                Label14.Text = "Conto Addebito"
                Label15.Text = "Controvalore FiFo  in €"
                Label16.Text = "Progetto"
                Label17.Text = "Netto ricevuto"
                Label18.Text = "Spese"


                Label19.Text = "Tasso di cambio"
                Label2.Text = "Progetto"
                Label20.Text = "Incasso"
                Label21.Text = "Rimborsi all'ONG Spese anticipate"
                Label22.Text = "Sede"
                Label23.Text = "Valuta"
                Label24.Text = "Spese"
                Label25.Text = "Conto Accredito"
                Label26.Text = "Rkd Nr."
                Label27.Text = "Donor"
                Label3.Text = "Sede"
                Label30.Text = "Differenza Cambio"
                Label31.Text = "Differenza C."
                Label32.Text = "InforEuro"
                Label4.Text = "Valuta"
                Label6.Text = "Importo in Valuta"
                Label7.Text = "Usa InforEuro"
                Label8.Text = "Valore in  €"
                Label9.Text = "Descrizione"
        End Select


    End Sub

End Class
