' Handles the currency choice on a correction form for head-office transfer compensations, then
' writes three journal lines through ADO into a staging table whose name is built from the
' computer name. SalvaRiga writes the receiving bank line, SalvaRigaOneri writes the bank-charges
' line and SalvaRigaS writes the sending transfer line. All three share form-level state:
' C_ValutaC, Sede_Passaggio, the rrcd1 recordset, sql and NomeTabella. Each routine finds a row by
' transaction number and site, or adds one if none is found. It then overwrites the row's fields,
' and negative deposits are flipped into withdrawals.
Imports ADODB
Partial Friend Class TransfersHQCompensazioniCorr
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Commits the picked currency to C_ValutaC, which SalvaRiga and SalvaRigaOneri store as
    ''' IdValuta. The combo text is reset to the item's display text.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        C_ValutaC = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        ' For currency 1001 the net transferred amount is copied unchanged into CambiatiInforEuro,
        ' which SalvaRiga later adds to DiffCambioCambiati to get C_Transferred.
        If C_ValutaC = 1001 Then
            CambiatiInforEuro.Text = NetTransferred.Text
        End If
        grossbirr.Focus()
    End Sub
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        ' Enter or Tab (character codes 13 and 9) confirms the currency just as a selection does,
        ' but only once C_ValutaC already holds a value.
        If (Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab) Then
            If Not IsNt(C_ValutaC) Then
                If C_ValutaC = 1001 Then
                    CambiatiInforEuro.Text = NetTransferred.Text
                End If

                grossbirr.Focus()
            End If
        End If
    End Sub

    Private Sub DataCombo2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Leave
    End Sub
    ''' <summary>
    ''' Writes the bank-account receipt line for the correction transaction, converting the received
    ''' amount at ExchangeRate_C and balancing it against the transferred amount.
    ''' </summary>
    Private Sub SalvaRiga()
        If IsNt(Numerotransazione_C.Text) Then Exit Sub
        ' With no site chosen, the global site is used, so all later queries and fields share one
        ' site value.
        If IsNt(Sede_Passaggio) Then
            Sede_Passaggio = Id_SedeGlobale
        End If

        If IsNt(ExchangeRate_C.Text) Then Exit Sub
        ' Example: received 1000 at rate 25 gives C_received = 40.00. A zero or non-numeric rate
        ' makes the conversion fail.
        C_received = Math.Round(CDbl(received.Text) / CDbl(ExchangeRate_C.Text), 2)
        C_received = Math.Round(C_received, 2)

        ' The "+ 0" on the text relies on late-bound conversion of the text to a number. Example:
        ' 41.50 converted plus a difference of 0 gives C_Transferred = 41.50, and C_bank = 41.50 −
        ' 40.00 = 1.50.
        C_Transferred = Math.Round(CDbl(CambiatiInforEuro.Text) + 0 + (DiffCambioCambiati.Text + 0), 2)

        C_bank = Math.Round(C_Transferred - C_received, 2)
        ' With no bank charges entered, the received value is forced to equal the transferred one,
        ' so no difference is left for a charges line.
        If IsNt(Bankcharges.Text) Then
            C_received = C_Transferred
            C_bank = 0
        End If
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione_C.Text) & " and idsede = " & Sede_Passaggio
        ' Leaving out the expense account keeps this query from picking up and overwriting the
        ' charges line written by SalvaRigaOneri.
        sql = sql & vbCrLf & " and not idconto = " & C_ContoSpese_C
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rrcd1
            ' An existing row for the transaction and site is updated in place. Only when none
            ' exists is a new row added and keyed.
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
            .Fields("idconto").Value = C_ContoBanca_C
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_ValutaC
            .Fields("importodepositi").Value = received.Text
            .Fields("eurodepositi").Value = C_received
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0
            ' For currency 1001 only the euro column carries the amount, and the currency-amount
            ' deposit is zeroed.
            If C_ValutaC = 1001 Then
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = C_received
                .Fields("importodepositi").Value = 0
            End If
            ' A negative amount becomes a withdrawal. Example: received −500 at rate 25 gives
            ' importoprelievi 500, europrelievi 20, and both deposit columns 0.
            If .Fields("importodepositi").Value < 0 Or (C_ValutaC = 1001 And .Fields("eurodepositi").Value < 0) Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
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
            ' The counterpart is the transfers account, the same account SalvaRigaS books the
            ' sending side to.
            .Fields("IDContoCp").Value = F_ContoTransfers()
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            .Update()
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Writes the bank-charges line on the expense account. Its euro value comes from the posted
    ''' bank and transfer lines, not from the form.
    ''' </summary>
    Private Sub SalvaRigaOneri()

        Dim costo As Decimal
        If IsNt(Numerotransazione_C.Text) Then Exit Sub
        If IsNt(Sede_Passaggio) Then
            Sede_Passaggio = Id_SedeGlobale
        End If

        If IsNt(Bankcharges.Text) Then Exit Sub
        ' Nets withdrawals minus deposits over the transfers and bank accounts. Example: 41.50
        ' withdrawn on transfers and 40.00 deposited on bank gives speseeuro = 1.50.
        sql = "select sum(europrelievi-eurodepositi) as speseeuro from partitadoppia where "
        sql = sql + vbCrLf & "  numerotransazione = " & Val(Numerotransazione_C.Text) & " and idsede = " & Sede_Passaggio
        sql = sql + vbCrLf & " and  (idconto = " & F_ContoTransfers() & " or idconto = " & C_ContoBanca_C & ")"
        ' If the totals query fails, control jumps straight to the row write and costo keeps its
        ' default of 0. A null sum also leaves costo at 0.
        On Error GoTo wronqw
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd20.EOF Then
            If Not IsNt(rrcd20.Fields("speseeuro").Value) Then costo = rrcd20.Fields("speseeuro").Value
        End If
        rrcd20.Close()
wronqw:

        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella & " where numerotransazione = " & Val(Numerotransazione_C.Text) & " and idsede = " & Sede_Passaggio
        ' Rows carrying the transfers account as either account are excluded. This keeps the bank
        ' line (counterpart transfers) and the sending line (account transfers) from being
        ' overwritten here.
        sql = sql + vbCrLf & " and not idconto = " & F_ContoTransfers() & " and not idcontocp = " & F_ContoTransfers()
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
            .Fields("idconto").Value = C_ContoSpese_C
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = "Expenses for Transfers from HQ"
            .Fields("IdValuta").Value = C_ValutaC
            .Fields("importodepositi").Value = Bankcharges.Text
            .Fields("eurodepositi").Value = costo

            ' As in SalvaRiga, currency 1001 keeps only the euro amount.
            If C_ValutaC = 1001 Then
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = costo
            End If
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0
            ' A negative charge is booked as a withdrawal, and the fixed description is replaced
            ' by the user's description.
            If .Fields("importodepositi").Value < 0 Or (C_ValutaC = 1001 And .Fields("eurodepositi").Value < 0) Then
                .Fields("Description").Value = Descrizione.Text
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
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
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            .Update()
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Writes the sending-side line, a withdrawal from the transfers account, using the S-side
    ''' transaction number, currency, project and site fields instead of the C-side ones.
    ''' </summary>
    Private Sub SalvaRigaS()
        If IsNt(Numerotransazione_S.Text) Then Exit Sub
        If IsNt(Sede_Passaggio) Then
            Sede_Passaggio = Id_SedeGlobale
        End If

        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        ' There is no account filter here, so the first row found for this transaction and site is
        ' the one reused.
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione_S.Text) & " and idsede = " & Sede_Passaggio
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
            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_ValutaSC
            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0
            ' The amount in sending currency and the net euro amount go in as withdrawals, and the
            ' bank account C_contobanca is the counterpart.
            .Fields("importoprelievi").Value = AmountInCurrency.Text
            .Fields("europrelievi").Value = NetTransferred.Text
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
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
            .Update()
            .Close()
        End With
    End Sub

End Class
