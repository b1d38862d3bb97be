' Records a headquarters transfer with a currency exchange by writing rows into a per-computer
' staging table, named "InserimentoProgetto" plus the checked machine name. The currency combo
' stores its value in C_ValutaC. SalvaRiga writes the receiving bank row, SalvaRigaOneri the
' bank-charges row and SalvaRigaS the sending row on the transfers account. All three share
' module-level state: sql, NomeTabella, the recordset rrcd1, Sede_Passaggio, and the account,
' project and site ids. Each method opens rrcd1 with a filter, updates the first matching row or
' adds one when none matches, then saves and closes it.
Partial Friend Class TransfersHQCambiaValutaIECorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only a committed selection changes C_ValutaC, and an empty selection keeps the previous
    ''' value. For currency id 1001 the euro amount field is filled from NetTransferred before focus
    ''' moves on to Grossbirr.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted

        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_ValutaC = DataCombo2.SelectedValue
        ' Resets the visible text to the selected item's display text, so the text shown and the
        ' stored value agree.
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        If C_ValutaC = 1001 Then
            CambiatiInforEuro.Text = NetTransferred.Text
        End If
        Grossbirr.Focus()
    End Sub
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        ' Enter (13) and Tab (9) are marked handled so the control does not process them further.
        ' Focus moves to Grossbirr only once a currency is set; otherwise the key is swallowed and
        ' focus stays here.
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            e.Handled = True
            If IsNothing.IsNt(C_ValutaC) = True Then
            Else
                If C_ValutaC = 1001 Then
                    CambiatiInforEuro.Text = NetTransferred.Text
                End If


                Grossbirr.Focus()

            End If

        End If


    End Sub
    ''' <summary>
    ''' Nothing is written when the transaction number or the exchange rate is empty.
    ''' </summary>
    Private Sub SalvaRiga()

        If IsNothing.IsNt(Numerotransazione_C.Text) Then
            Exit Sub
        End If
        If IsNothing.IsNt(Sede_Passaggio) = True Then
            Sede_Passaggio = Id_SedeGlobale
        End If
        If IsNothing.IsNt(ExchangeRate_C.Text) Then
            Exit Sub
        End If
        ' The euro equivalent of the amount received is the local amount divided by the rate, for
        ' example 1000 / 4.0 = 250.00.
        C_received = Math.Round(received.Text / ExchangeRate_C.Text, 2)
        C_received = Math.Round(C_received, 2)

        ' Adding 0 to the text boxes forces numeric addition instead of string concatenation, for
        ' example 255.00 + 0.50 = 255.50.
        C_Transferred = Math.Round((CambiatiInforEuro.Text + 0) + (DiffCambioCambiati.Text + 0), 2)

        ' The bank's share is the transferred euro minus the received euro, for example 255.50 -
        ' 250.00 = 5.50.
        C_bank = Math.Round(C_Transferred - C_received, 2)

        ' With no bank charges entered, the received amount is taken to equal the transferred
        ' amount and the bank share is 0.
        If IsNothing.IsNt(Bankcharges.Text) Then
            C_received = C_Transferred
            C_bank = 0
        End If
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        ' Val turns a non-numeric transaction number into 0. Excluding the expense account keeps
        ' this query from matching the charges row written by SalvaRigaOneri.
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione_C.Text) & " and idsede = " & Sede_Passaggio

        sql = sql & vbCrLf & " and not idconto = " & C_ContoSpese_C
        ' ADO cursor type 1 (keyset) and lock type 3 (optimistic) make the recordset updatable.
        rrcd1.Open(sql, cn, 1, 3)
        Try
        With rrcd1
            ' The key fields are set only on a new row, and every other field is overwritten on
            ' both new and existing rows.
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_C.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Me.Iddate.Text
            .Fields("dataFattura").Value = Me.Iddate.Text
            .Fields("DataReport").Value = Me.Iddate.Text

            .Fields("idconto").Value = C_ContoBanca_C
            .Fields("idContatto").Value = 0

            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_ValutaC
            .Fields("importodepositi").Value = received.Text
            .Fields("eurodepositi").Value = C_received
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0
            ' For currency 1001 the local-currency deposit is zeroed and only the euro amount is
            ' kept.
            If C_ValutaC = 1001 Then
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = C_received
                .Fields("importodepositi").Value = 0
            End If

            ' A negative deposit is stored as a positive withdrawal. For example, deposits of -500
            ' and -125 euro become withdrawals of 500 and 125 euro, and both deposit fields become
            ' 0.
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
            ' The counterpart is the transfers account. IdGruppo is looked up from the account set
            ' just above, so that field must be assigned first.
            .Fields("IDContoCp").Value = F_ContoTransfers()

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            .Update()
            .Close()
        End With
        Finally
            ' State 0 means closed and EditMode 0 means no pending edit. If an error occurs before
            ' Close, any pending change is discarded and rrcd1 is closed so the next save can
            ' reopen it.
            If rrcd1.State <> 0 Then
                If rrcd1.EditMode <> 0 Then rrcd1.CancelUpdate()
                rrcd1.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Nothing is written when the transaction number or the bank charges are empty.
    ''' </summary>
    Private Sub SalvaRigaOneri()
        Dim Euro_sp As Decimal
        If IsNothing.IsNt(Numerotransazione_C.Text) Then
            Exit Sub
        End If
        If IsNothing.IsNt(Sede_Passaggio) = True Then
            Sede_Passaggio = Id_SedeGlobale
        End If
        If IsNothing.IsNt(Bankcharges.Text) Then
            Exit Sub
        End If


        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        ' The euro charges are the net of withdrawals minus deposits over this transaction's
        ' transfers-account and bank-account rows. For example, 255.50 withdrawn and 250.00
        ' deposited gives 5.50.
        sql = "select sum(europrelievi-eurodepositi) as speseeuro from partitadoppia where "
        sql = sql & vbCrLf & "  numerotransazione = " & Val(Numerotransazione_C.Text) & " and idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " and  (idconto = " & F_ContoTransfers() & " or idconto = " & C_ContoBanca_C & ")"

        ' From here any error closes the open recordsets and is raised to the caller.
        On Error GoTo Err
        rrcd20.Open(sql, cn, 1, 2)


        If Not rrcd20.EOF Then
            ' Euro_sp stays 0 when no row matches or the sum is null.
            If Not IsNothing.IsNt(rrcd20.Fields("speseeuro").Value) Then Euro_sp = rrcd20.Fields("speseeuro").Value
        End If
        rrcd20.Close()


        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella & " where numerotransazione = " & Val(Numerotransazione_C.Text) & " and idsede = " & Sede_Passaggio
        ' Rows that use the transfers account as either account or counterpart are excluded. That
        ' leaves out the sending row and the bank row, so only the charges row can match.
        sql = sql & vbCrLf & " and not idconto = " & F_ContoTransfers() & " and not idcontocp = " & F_ContoTransfers()

        rrcd1.Open(sql, cn, 1, 3)
        With rrcd1
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_C.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If
            .Fields("IdSedeAmm").Value = C_SedeAmm

            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Me.Iddate.Text
            .Fields("dataFattura").Value = Me.Iddate.Text
            .Fields("DataReport").Value = Me.Iddate.Text
            .Fields("idconto").Value = C_ContoSpese_C
            .Fields("idContatto").Value = 0

            .Fields("Description").Value = "Expenses for Transfers from HQ"
            .Fields("IdValuta").Value = C_ValutaC
            .Fields("importodepositi").Value = Bankcharges.Text
            .Fields("eurodepositi").Value = Euro_sp
            ' For currency 1001 only the euro charges are kept.
            If C_ValutaC = 1001 Then
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = Euro_sp

            End If
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0
            ' Negative charges are recorded as a withdrawal and take the user's description
            ' instead of the fixed text.
            If .Fields("importodepositi").Value < 0 Then
                .Fields("Description").Value = Me.Descrizione.Text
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

            ' The bank account is the counterpart of the charges row.
            .Fields("IDContoCp").Value = C_ContoBanca_C
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            .Update()
            .Close()
        End With
        Exit Sub
' Both recordsets are closed and any pending edit is cancelled, then the original error is
' rethrown to the caller.
Err:
        If rrcd20.State <> 0 Then rrcd20.Close()
        If rrcd1.State <> 0 Then
            If rrcd1.EditMode <> 0 Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Throw Err.GetException()
    End Sub

    ''' <summary>
    ''' Uses the separate transaction number from Numerotransazione_S, and its own currency
    ''' (C_ValutaSC), project, bank and site values. The filter has no account condition, so the
    ''' first row of that transaction and site is the one updated.
    ''' </summary>
    Private Sub SalvaRigaS()
        If IsNothing.IsNt(Numerotransazione_S.Text) Then
            Exit Sub
        End If
        ' Like the other two rows, this one falls back to the global site when no site is set.
        If IsNothing.IsNt(Sede_Passaggio) = True Then
            Sede_Passaggio = Id_SedeGlobale
        End If
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione_S.Text) & " and idsede = " & Sede_Passaggio

        rrcd1.Open(sql, cn, 1, 3)


        With rrcd1
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_S.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Me.Iddate.Text
            .Fields("dataFattura").Value = Me.Iddate.Text
            .Fields("DataReport").Value = Me.Iddate.Text
            .Fields("idconto").Value = F_ContoTransfers()
            .Fields("idContatto").Value = 0

            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_ValutaSC

            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0
            ' The sending side is a withdrawal: AmountInCurrency in the sending currency and
            ' NetTransferred in euro.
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

            ' The counterpart is C_contobanca, not the C_ContoBanca_C used by the other two rows.
            .Fields("IDContoCp").Value = C_contobanca
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeC
            .Update()
            .Close()
        End With

    End Sub

End Class
