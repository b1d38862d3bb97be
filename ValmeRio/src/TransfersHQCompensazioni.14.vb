' Records a currency-exchange transfer as ledger rows in a staging table named InserimentoProgetto
' plus the cleaned PC name. It uses the shared connection cn and the shared recordsets rrcd1 and
' rrcd20. The DataCombo2 handlers keep the chosen currency id in the shared C_ValutaC, which the
' save routines write as IdValuta. SalvaRiga writes the bank receipt line, SalvaRigaOneri the
' bank-charges line (its euro value read back from partitadoppia), and SalvaRigaS the outgoing
' line on the transfers account; each updates the matching row or adds one. Option Strict Off lets
' textbox strings convert implicitly to numbers and field values.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class TransfersHQCompensazioni
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Designer labels and frames; TraduciFormTransfersHQCompensazioni sets their captions for the
    ''' client language.
    ''' </summary>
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
#End Region

    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted

        ' The null check leaves the stored currency id unchanged when the commit has no selected
        ' item.
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' From here any error is skipped, so a value that cannot be stored in C_ValutaC still lets
        ' the focus move on.
        On Error Resume Next
        ' C_ValutaC is shared form state: SalvaRiga and SalvaRigaOneri write it as IdValuta and
        ' test it against 1001.
        C_ValutaC = DataCombo2.SelectedValue
        ' Shows the item's display text in the box rather than its underlying value.
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        Grossbirr.Focus()
    End Sub

    Private Sub TransfersHQCompensazioni_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        ' Character 13 is Enter and 9 is Tab; either one moves on only once a currency id is held,
        ' so the focus stays here while C_ValutaC is empty.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNothing.IsNt(C_ValutaC) Then Grossbirr.Focus()

        End If
    End Sub

    Private Sub DataCombo2_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo2.Enter
        ' Errors are skipped, so a failed lookup leaves the box as it was instead of raising.
        On Error Resume Next
        ' Rebuilds the text from the valute description for the id in C_ValutaC, so the box
        ' matches the stored id even if the user typed over it; the whole text is then selected so
        ' typing replaces it.
        DataCombo2.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaC)
        DataCombo2.Select(0, Len(DataCombo2.Text))
    End Sub

    ''' <summary>
    ''' Writes the receiving bank's line: the local amount and its euro value go to the bank account
    ''' C_ContoBanca_C, with the transfers account as counterpart. Nothing is saved unless the
    ''' transaction number is present and numeric and an exchange rate is entered.
    ''' </summary>
    Private Sub SalvaRiga()
        If IsNothing.IsNt(Numerotransazione_C.Text) Then Exit Sub
        If Not IsNumeric(Numerotransazione_C.Text) Then Exit Sub
        If IsNothing.IsNt(ExchangeRate_C.Text) Then Exit Sub
        ' Euro value of the amount received, e.g. 1000 received at rate 1.25 gives 800.00.
        C_received = Math.Round(received.Text / ExchangeRate_C.Text, 2)
        C_received = Math.Round(C_received, 2)

        ' Euro sent is the InforEuro amount plus the exchange difference, e.g. 805 + 5 = 810.00;
        ' the + 0 terms do not change the sum.
        C_Transferred = Math.Round(CDbl(CambiatiInforEuro.Text) + 0 + (CDbl(DiffCambioCambiati.Text) + 0), 2)

        ' Bank charge in euro is what was sent minus what arrived, e.g. 810 − 800 = 10.00.
        C_bank = Math.Round(C_Transferred - C_received, 2)


        ' With no bank charges entered, the receipt is booked at the full euro sent and the charge
        ' is zero, so the received euro equals the euro sent.
        If IsNothing.IsNt(Bankcharges.Text) Then

            C_received = C_Transferred
            C_bank = 0

        End If

        ' Each PC has its own staging table, named from the cleaned machine name.
        NomeTabella = "InserimentoProgetto" + Controlla_stringa(ApriDbSede.NomePc)

        ' Transaction number and site pick the row; leaving out the expense account keeps the
        ' charges line written by SalvaRigaOneri, which shares the transaction number, from being
        ' overwritten here.
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Numerotransazione_C.Text & " and idsede = " & Id_SedeGlobale
        sql = sql & vbCrLf & " and not idconto = " & C_ContoSpese_C

        ' A keyset cursor with optimistic locking lets the row be edited and saved with Update;
        ' rrcd1 is shared, so it must be closed before another save opens it again.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        With rrcd1
            ' With no existing row a new one is added and given its key fields; otherwise the
            ' first matching row is updated in place.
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
            .Fields("idconto").Value = C_ContoBanca_C
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_ValutaC
            .Fields("importodepositi").Value = received.Text
            .Fields("eurodepositi").Value = C_received
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0

            ' For currency id 1001 no local amount is kept, only the euro amount.
            If C_ValutaC = 1001 Then
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = C_received
                .Fields("importodepositi").Value = 0
            End If

            ' A negative receipt moves to the withdrawal columns with its sign flipped, e.g.
            ' received -500 at rate 1 gives europrelievi 500 and both deposit columns 0; for 1001
            ' the euro value is tested because the local amount was just zeroed.
            If .Fields("importodepositi").Value < 0 Or (C_ValutaC = 1001 And .Fields("eurodepositi").Value < 0) Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
            End If

            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = C_progetto_Crendiconto_C
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0         'serve    
            .Fields("Definito").Value = True

            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            ' Counterpart is the transfers account; SalvaRigaOneri relies on this IDContoCp to
            ' leave this row out of its query.
            .Fields("IDContoCp").Value = F_ContoTransfers()
            ' The group is derived from the account already set on the row, so idconto must be
            ' assigned before this line.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C

            ' Saves the row, then closes the shared recordset so the next routine can reopen it.
            .Update()
            .Close()
        End With
    End Sub

    ''' <summary>
    ''' Writes the bank-charges line: the local charge from Bankcharges goes on the expense account
    ''' C_ContoSpese_C with the bank account as counterpart. It exits without saving when
    ''' Bankcharges is empty, the case in which SalvaRiga books the charge as zero.
    ''' </summary>
    Private Sub SalvaRigaOneri()
        ' Holds the euro charge; as a Decimal it stays 0 when the query returns no row or a null
        ' sum.
        Dim c_CambioBoc As Decimal
        If IsNothing.IsNt(Numerotransazione_C.Text) Then
            Exit Sub
        End If
        If Not IsNumeric(Numerotransazione_C.Text) Then
            Exit Sub
        End If


        If IsNothing.IsNt(Bankcharges.Text) Then
            Exit Sub
        End If


        ' Net euro withdrawn over the transfers and bank accounts for this transaction, e.g. 810
        ' out of transfers and 800 into the bank gives 10, the euro value of the charges.
        sql = "select sum(europrelievi-eurodepositi) as speseeuro from partitadoppia where "
        sql = sql & vbCrLf & "  numerotransazione = " & Numerotransazione_C.Text & " and idsede = " & Id_SedeGlobale
        sql = sql & vbCrLf & " and  (idconto = " & F_ContoTransfers() & " or idconto = " & C_ContoBanca_C & ")"

        ' From here every error resumes at the next statement, so a failed query or save lets the
        ' remaining lines run instead of stopping the routine.
        On Error GoTo passa

        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd20.EOF Then
            If Not IsNothing.IsNt(rrcd20.Fields("speseeuro").Value) Then
                c_CambioBoc = rrcd20.Fields("speseeuro").Value
            End If
        End If
        rrcd20.Close()
        NomeTabella = "InserimentoProgetto" + Controlla_stringa(ApriDbSede.NomePc)

        ' Excluding rows on the transfers account or with it as counterpart skips the lines from
        ' SalvaRigaS and SalvaRiga, leaving only this transaction's charges line to update.
        sql = "select * from " & NomeTabella & " where numerotransazione = " & Numerotransazione_C.Text & " and idsede = " & Id_SedeGlobale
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
            .Fields("idconto").Value = C_ContoSpese_C
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_ValutaC
            .Fields("importodepositi").Value = Bankcharges.Text
            .Fields("eurodepositi").Value = c_CambioBoc
            ' As in SalvaRiga, currency id 1001 keeps only the euro amount.
            If C_ValutaC = 1001 Then
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = c_CambioBoc
            End If
            ' Withdrawal columns are reset after the 1001 branch; the sign test then moves a
            ' negative charge across, e.g. eurodepositi -10 becomes europrelievi 10.
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0
            If .Fields("importodepositi").Value < 0 Or (C_ValutaC = 1001 And .Fields("eurodepositi").Value < 0) Then
                .Fields("Description").Value = Descrizione.Text
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
            End If
            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = C_progetto_Crendiconto_C
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0         'serve    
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
        ' The normal exit keeps control from falling into the error label.
        Exit Sub
passa:
        ' Skips the statement that failed and continues with the one after it.
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes the sending side: the amount leaving the transfers account in currency C_ValutaSC and
    ''' its euro value, with C_contobanca as counterpart. It is keyed by Numerotransazione_S and
    ''' uses the sender's project and site globals rather than the _C ones.
    ''' </summary>
    Private Sub SalvaRigaS()
        If IsNothing.IsNt(Numerotransazione_S.Text) Then Exit Sub
        If Not IsNumeric(Numerotransazione_S.Text) Then Exit Sub


        NomeTabella = "InserimentoProgetto" + Controlla_stringa(ApriDbSede.NomePc)

        ' Unlike SalvaRiga, no account filter is applied, so the first row with this transaction
        ' number and site is the one updated.
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Numerotransazione_S.Text & " and idsede = " & Id_SedeGlobale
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
            .Fields("idconto").Value = F_ContoTransfers()
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_ValutaSC
            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0
            ' Outgoing money goes in the withdrawal columns, with AmountInCurrency in local
            ' currency and NetTransferred in euro.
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
            .Fields("Correzione").Value = 0         'serve    
            .Fields("Definito").Value = True

            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            .Fields("IDContoCp").Value = C_contobanca
            ' The group comes from the transfers account set as idconto above.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeC
            .Update()
            .Close()
        End With

    End Sub

    ''' <summary>
    ''' Sets captions and the default description for the client language; EN, ES, PO and FR have
    ''' their own text, and any other code gets the Italian set. Because it overwrites
    ''' Descrizione.Text, which the save routines store as Description, calling it after the user
    ''' edits the description replaces that text.
    ''' </summary>
    Private Sub TraduciFormTransfersHQCompensazioni()
        ' Errors are skipped per statement, so one caption that cannot be set does not stop the
        ' rest.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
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
                Label21.Text = "Compensazioni"
                Label22.Text = "Branch"
                Label23.Text = "Currency"
                Label24.Text = "Expenditure"
                Label25.Text = "Credit to"
                Label26.Text = "Rkd Nr."
                Label3.Text = "Branch"
                Label30.Text = "Change difference"
                Label31.Text = "Difference"
                Label32.Text = "InforEuro"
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
                Label21.Text = "Compensaciones"
                Label22.Text = " Filial"
                Label23.Text = "Moeda"
                Label24.Text = "Gasto"
                Label25.Text = "Crédito para"
                Label26.Text = "Rkd Nº."
                Label3.Text = " Filial"
                Label30.Text = "Diferença Cambio"
                Label31.Text = "Diferencia"
                Label32.Text = "InforEuro"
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
                Label21.Text = "Compensações"
                Label22.Text = "Rama"
                Label23.Text = "Divisa"
                Label24.Text = "Despesa"
                Label25.Text = "Crédito a"
                Label26.Text = "Rkd Nr."
                Label3.Text = "Rama"
                Label30.Text = "Diferencia Cambio"
                Label31.Text = "Diferença"
                Label32.Text = "InforEuro"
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
                Label21.Text = "Compensations"
                Label22.Text = "Oficine"
                Label23.Text = "Devise"
                Label24.Text = "Dépense"
                Label25.Text = "Crédit à"
                Label26.Text = "Numéro de série"
                Label3.Text = "Oficine"
                Label30.Text = "Différence Changem."
                Label31.Text = "Différence"
                Label32.Text = "InforEuro"
                Label4.Text = "Devise"
                Label5.Text = "Description"
                Label6.Text = "Montant en devise"
                Label7.Text = "Utiliser InforEuro"
                Label8.Text = "Contre-valeur en €"
                Label9.Text = "Contre-valeur LiFo en €"

            ' Also taken for an unknown language code.
            Case Else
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
                Label21.Text = "Compensazioni"
                Label22.Text = "Sede"
                Label23.Text = "Valuta"
                Label24.Text = "Oneri"
                Label25.Text = "Accredita a"
                Label26.Text = "Rkd Nr."
                Label3.Text = "Sede"
                Label30.Text = "Diff.Cambio"
                Label31.Text = "Difference"
                Label32.Text = "InforEuro"
                Label4.Text = "Valuta"
                Label5.Text = "Description"
                Label6.Text = "Importo in Currency"
                Label7.Text = "Use InforEuro"
                Label8.Text = "Contra Value in €"
                Label9.Text = "Contra Value LiFo  in €"
        End Select
    End Sub

End Class
