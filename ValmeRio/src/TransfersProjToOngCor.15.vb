' Handles two combo boxes on the transfer form and writes three rows for one transfer into a
' staging table named after this PC. Picking the currency in DataCombo2 sets C_ValutaC, which
' SalvaRiga and SalvaRigaOneri then write to their rows. Picking a contact in DataCombo4 turns on
' Command1 once an expense account is known. SalvaRiga writes the receiving bank line,
' SalvaRigaOneri the bank-charge line and SalvaRigaS the sending line on the transfers account.
' All three share the class-level rrcd1, sql and NomeTabella, so they must run one after another,
' and each closes rrcd1 before it returns normally.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class TransfersProjToOngCor
    Inherits System.Windows.Forms.Form

    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted

        ' Committing with no item selected leaves the earlier currency in place.
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        C_ValutaC = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        ' For currency id 1001 the net transferred amount is copied straight into
        ' CambiatiInforEuro, because no conversion is needed.
        If C_ValutaC = 1001 Then CambiatiInforEuro.Text = NetTransferred.Text
        grossbirr.Focus()

    End Sub
    Private Sub DataCombo2_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        ' Enter (13) or Tab (9) only moves on once a currency has already been committed;
        ' otherwise the key is ignored here.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNothing.IsNt(C_ValutaC) = False Then
                If C_ValutaC = 1001 Then CambiatiInforEuro.Text = NetTransferred.Text
                grossbirr.Focus()
            End If
        End If
    End Sub

    Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo4.SelectionChangeCommitted

        If DataCombo4.SelectedValue Is Nothing Then Exit Sub
        C_Contatto = DataCombo4.SelectedValue
        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)


        ' Command1 is enabled only after the expense account C_ContoSpese_C is set, whatever
        ' contact was picked.
        If IsNothing.IsNt(C_ContoSpese_C) = False Then
            Command1.Enabled = True
            Command1.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Entering the combo skips straight to Command1 when the expense account is already known.
    ''' </summary>
    Private Sub DataCombo4_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataCombo4.Enter

        If IsNothing.IsNt(C_ContoSpese_C) = False Then
            Command1.Enabled = True
            Command1.Focus()
        End If

    End Sub
    Private Sub DataCombo4_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress
        If Asc(e.KeyChar) = 13 Then
            ' Any error from enabling or focusing Command1 is ignored, so a failed focus never
            ' blocks the key press.
            On Error Resume Next
            If IsNothing.IsNt(C_ContoSpese_C) = False Then
                Command1.Enabled = True
                Command1.Focus()
            End If
        End If

    End Sub

    Private Sub SalvaRiga()

        ' With no transaction number or no exchange rate nothing is written, because the row could
        ' not be found or priced.
        If IsNothing.IsNt(Numerotransazione_C.Text) = True Then Exit Sub
        If IsNothing.IsNt(VariabiliComuni.Sede_Passaggio) = True Then VariabiliComuni.Sede_Passaggio = VariabiliComuni.Sede_Passaggio
        If IsNothing.IsNt(ExchangeRate_C.Text) = True Then Exit Sub


        ' Option Strict Off lets the two text boxes be divided after implicit conversion, so
        ' non-numeric text throws here. For example, received 1500 at rate 1.5 gives 1000.00.
        C_received = received.Text / ExchangeRate_C.Text
        C_received = Math.Round(C_received, 2)

        C_Transferred = Math.Round(CDbl(NetTransferred.Text), 2)
        ' The gap between the net transferred amount and the converted receipt is taken as the
        ' bank cost. For example, 1002.456 rounds to 1002.46, and 1002.46 minus 1000.00 gives
        ' 2.46.
        C_bank = C_Transferred - C_received

        ' With no bank charges entered, the receipt is forced to equal the net transfer and the
        ' gap is dropped, so the two lines balance.
        If IsNothing.IsNt(Bankcharges.Text) = True Then
            C_received = C_Transferred
            C_bank = 0
        End If


        NomeTabella = "InserimentoProgetto" & Controlla_stringa(ApriDbSede.NomePc)

        ' Val turns a non-numeric transaction number into 0. Excluding the expense-account row
        ' keeps this update off the charge line that SalvaRigaOneri writes for the same
        ' transaction.
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione_C.Text) & " and idsede = " & VariabiliComuni.Sede_Passaggio
        sql = sql & vbCrLf & " and not idconto = " & C_ContoSpese_C
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        With rrcd1
            ' The first save inserts a new row. Later saves for the same transaction overwrite the
            ' fields of the existing row.
            If .EOF = True Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_C.Text
                .Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
            End If

            .Fields("IdSedeAmm").Value = C_SedeAmm

            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("idconto").Value = C_ContoBanca_C
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Description.Text
            .Fields("IdValuta").Value = C_ValutaC
            .Fields("importodepositi").Value = received.Text

            .Fields("eurodepositi").Value = C_received
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0
            ' For currency 1001 only the euro deposit is kept, and the currency amount is zeroed.
            If C_ValutaC = 1001 Then
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = C_received
                .Fields("importodepositi").Value = 0

            End If
            ' A negative deposit is moved to the withdrawal columns as a positive value, so no row
            ' stores a negative deposit.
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

            .Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            ' The counterpart account is the transfers account, which pairs this bank line with
            ' the line SalvaRigaS writes.
            .Fields("IDContoCp").Value = Funzioni_leggi_conto_fornitori.F_ContoTransfers
            ' IdGruppo is looked up from the account just written, so idconto must be set before
            ' this line.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            .Update()
            .Close()

        End With

    End Sub

    Private Sub SalvaRigaOneri()
        Dim TotalePagato As Decimal
        If IsNothing.IsNt(Numerotransazione_C.Text) = True Then Exit Sub
        If IsNothing.IsNt(VariabiliComuni.Sede_Passaggio) = True Then VariabiliComuni.Sede_Passaggio = VariabiliComuni.Sede_Passaggio
        ' No charge line is written when the bank charges box is empty.
        If IsNothing.IsNt(Bankcharges.Text) = True Then Exit Sub

        'calcola le spese in euro
        sql = "select sum(europrelievi-eurodepositi) as speseeuro from partitadoppia where "
        sql = sql & vbCrLf & "  numerotransazione = " & Val(Numerotransazione_C.Text) & " and idsede = " & VariabiliComuni.Sede_Passaggio
        sql = sql & vbCrLf & " and  (idconto = " & Funzioni_leggi_conto_fornitori.F_ContoTransfers & " or idconto = " & C_ContoBanca_C & ")"


        On Error GoTo ErrorHandler
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd20.EOF = False Then
            If IsNothing.IsNt(rrcd20.Fields("speseeuro").Value) = False Then
                TotalePagato = rrcd20.Fields("speseeuro").Value
            End If
        End If
        rrcd20.Close()

        NomeTabella = "InserimentoProgetto" & Controlla_stringa(ApriDbSede.NomePc)

        sql = "select * from " & NomeTabella & " where numerotransazione = " & Val(Numerotransazione_C.Text) & " and idsede = " & VariabiliComuni.Sede_Passaggio
        ' Leaving out rows whose account or counterpart is the transfers account skips both the
        ' bank line and the sending line, so only the charge row is matched.
        sql = sql & vbCrLf & " and not idconto = " & F_ContoTransfers() & " and not idcontocp = " & F_ContoTransfers()
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        With rrcd1
            If .EOF = True Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_C.Text
                .Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
            End If

            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("idconto").Value = C_ContoSpese_C
            .Fields("idContatto").Value = 0
            ' Left caps the copied description at 50 characters after the "Oneri " prefix.
            .Fields("Description").Value = "Oneri " & Strings.Left(Description.Text, 50)
            .Fields("IdValuta").Value = C_ValutaC
            .Fields("importodepositi").Value = Bankcharges.Text
            .Fields("eurodepositi").Value = TotalePagato
            ' For currency 1001 the charge is kept in euro only.
            If C_ValutaC = 1001 Then
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = TotalePagato
            End If

            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0
            ' A negative charge becomes a withdrawal, and the description loses its "Oneri "
            ' prefix.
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

            .Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            ' The counterpart is the receiving bank account, which ties the charge to the bank
            ' line.
            .Fields("IDContoCp").Value = C_ContoBanca_C
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            .Update()
            .Close()

        End With
        Exit Sub
' The original exception is captured first, both recordsets are closed with any pending edit
' cancelled, and then the exception is rethrown. The caller sees the real failure and rrcd1 is
' left closed for the next save.
ErrorHandler:
        Dim Errore As Exception = Err.GetException()
        On Error Resume Next
        If rrcd20.State <> ObjectStateEnum.adStateClosed Then rrcd20.Close()
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then rrcd1.CancelUpdate() : rrcd1.Close()
        On Error GoTo 0
        Throw Errore
    End Sub
    Private Sub SalvaRigaS()

        ' The sending side uses its own transaction number, Numerotransazione_S, and writes
        ' nothing when it is blank.
        If IsNothing.IsNt(Numerotransazione_S.Text) = True Then Exit Sub
        If IsNothing.IsNt(VariabiliComuni.Sede_Passaggio) = True Then VariabiliComuni.Sede_Passaggio = VariabiliComuni.Sede_Passaggio

        NomeTabella = "InserimentoProgetto" & Controlla_stringa(ApriDbSede.NomePc)

        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione_S.Text) & " and idsede = " & VariabiliComuni.Sede_Passaggio
        ' There is no account filter here, so the first row found for this transaction and site is
        ' overwritten.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        With rrcd1
            If .EOF = True Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_S.Text
                .Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
            End If

            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            ' The sending line sits on the transfers account with C_contobanca as its counterpart,
            ' which mirrors the receiving line written by SalvaRiga.
            .Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_ContoTransfers
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Description.Text
            ' The sending currency C_ValutaSC, project C_ProgettoRendiconto and site C_SedeC come
            ' from the sending side, not from the receiving-side fields.
            .Fields("IdValuta").Value = C_ValutaSC
            .Fields("importodepositi").Value = 0

            .Fields("eurodepositi").Value = 0
            ' The amount leaving is stored as a withdrawal: AmountInCurrency in the sending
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
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True

            .Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            .Fields("IDContoCp").Value = C_contobanca
            ' As in the other saves, IdGruppo depends on idconto already being assigned above.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeC
            .Update()
            .Close()

        End With


    End Sub

End Class
