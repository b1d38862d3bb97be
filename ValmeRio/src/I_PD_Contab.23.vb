' Supports the I_PD form's transfer panel and its payslip (BP24) panel by resetting their
' controls, loading and summing rows, and reading account budgets. The routines share module-level
' state: ids such as PD_Conto, PD_Contatto, BP24_Creditore and TRC_ContoTransfers are set or
' cleared here and read by the other routines. BP24_InizializzaBusta must run before
' BP24Visualizza and BP24Calcola_balance, because both query the work table TempLggBusta plus
' NomePc that it creates. Amounts are written as text with a comma decimal ("0,00"), and CDbl
' later reads them back under the current locale.
Partial Module I_PD_Contab
    ''' <summary>
    ''' Clears the transfer panel's text fields and sets amounts to two decimals and the exchange
    ''' rate to four. It then zeroes the module ids and refills TRCombo4 with the nomeconto of the
    ''' account that F_ContoInvii or F_ContoTransfers returns, chosen by PD_Val.
    ''' </summary>
    Public Sub TRAzzeraI_Pd()
        TRC_ContoTransfers = 0
        I_PD.TRDcProgetto.Text = ""
        I_PD.TRDCBanca1.Text = ""
        I_PD.TRDcSpese.Text = ""
        I_PD.TRDcSpese.Text = ""
        I_PD.TRDCBanca1.Text = ""
        I_PD.TRComboSede.Text = ""
        I_PD.TRDCValute.Text = ""
        I_PD.TRNumReg.Text = ""
        I_PD.TRGrossTransferred.Text = "0,00"
        I_PD.TRExcRate.Text = "0,0000"
        I_PD.TRAmountInCurr.Text = "0,00"
        I_PD.TRNetTransferred.Text = "0,00"
        I_PD.TRTransfercharges.Text = "0,00"
        I_PD.TRTransfersChargeVal.Text = "0,00"
        I_PD.TRTransfercharges.Text = "0,00"
        Sede_Passaggio = 0
        PD_Val = 0
        PD_ContoBanca = 0
        PD_ContoSpese = 0
        PD_Contatto = 0
        I_PD.TRDcContatto.Text = ""
        If PD_Val = 1001 Then
            TRC_ContoTransfers = F_ContoInvii()
            I_PD.TRCombo4.Text = CaricaValore("Conti", "nomeconto", "idconto", TRC_ContoTransfers)
        Else
            TRC_ContoTransfers = F_ContoTransfers()
            I_PD.TRCombo4.Text = CaricaValore("Conti", "nomeconto", "idconto", TRC_ContoTransfers)
        End If

    End Sub

    ''' <summary>
    ''' Copies the selected grid row's account and creditor into the BP24 pickers. Only rows whose
    ''' Ordine is 1 pass; any other row gets a message and returns.
    ''' </summary>
    Public Sub BP24Visualizza()

        If Not I_PD.BP24_DGBustaPaga.Rows(I_PD.BP24_DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value = 1 Then
            MsgBox("Si possono modificare solo le Budget Lines dell'emolumento !!!")
            Exit Sub
        End If
        ' idtransazione is the identity key of the work table, so it picks exactly one record to
        ' load.
        BP24_Riga = I_PD.BP24_DGBustaPaga.Rows(I_PD.BP24_DGBustaPaga.CurrentRow.Index).Cells("idtransazione").Value
        If IsNt(BP24_Riga) Then
            Exit Sub
        Else
            Dim rstTransazione As New ADODB.Recordset
            rstTransazione.Open("Select * from TempLggBusta" & NomePc & " where idtransazione=" & BP24_Riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Each field is copied only when it is not null. Otherwise the picker and its module
            ' id keep their previous values.
            If Not IsNt(rstTransazione.Fields("idconto").Value) Then
                PD_Conto = rstTransazione.Fields("idconto").Value
                ' The picker shows contoreport and nomeconto joined by a space.
                I_PD.BP24DCBItem.Text = CaricaValore("conti", "contoreport + ' ' +nomeconto ", "idconto", PD_Conto)
            End If
            If Not IsNt(rstTransazione.Fields("idcontatto").Value) Then
                BP24_Creditore = rstTransazione.Fields("idcontatto").Value
                I_PD.BP24_DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", BP24_Creditore)
            End If
            rstTransazione.Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets every BP24 entry control and clears the account, contact, badge and creditor ids. On
    ''' Error Resume Next makes any assignment that fails be skipped so the rest of the reset still
    ''' runs.
    ''' </summary>
    Public Sub BP24Azzera()
        On Error Resume Next
        I_PD.BP24DCBItem.Text = "Seleziona"
        I_PD.BP24Dare.Text = "0,00"
        I_PD.BP24Avere.Text = "0,00"
        I_PD.BP24Saldo.Text = "0,00"
        I_PD.BP24Saldo1.Text = "0,00"
        I_PD.BP24S_budget.Text = "0,00"
        I_PD.BP24DcProgetto.Text = ""
        I_PD.BP24DcValuta.Text = ""
        I_PD.BP24DCBItem.Text = ""
        I_PD.BP24Field.Text = ""
        I_PD.BP24ComboSede.Text = ""
        I_PD.BP24Dipendente.Text = ""
        I_PD.BP24DCBItem.Text = ""
        PD_Conto = 0
        PD_Contatto = 0
        N_Badge = ""
        PD_Contatto = 0
        BP24_Creditore = 0
        I_PD.BP24ComboSede.Text = ""
        I_PD.BP24Field.Text = ""
        I_PD.BP24DcProgetto.Text = ""
        I_PD.BP24DCBItem.Text = ""
        I_PD.BP24DcValuta.Text = ""
        I_PD.BP24Dipendente.Text = ""
        I_PD.Cursor = Cursors.Default
        I_PD.BP24Label5.Text = "Percipiente (F7 -> Tutti)"
    End Sub
    ''' <summary>
    ''' Sums ImportoDepositi as Dare and ImportoPrelievi as Avere over the whole work table, then
    ''' shows Dare − Avere as the balance. For example, deposits of 1500 and withdrawals of 400 give
    ''' BP24Totale 1100, shown with two decimals.
    ''' </summary>
    Public Sub BP24Calcola_balance()
        Dim Dare As Double, Avere As Double
        Dim rstTransazione As New ADODB.Recordset
        rstTransazione.Open("SELECT Sum(importoDepositi) AS SommaDiDepositi, Sum(importoPrelievi) AS SommaDiPrelievi FROM TempLggBusta" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        I_PD.BP24Avere.Text = "0,00"
        I_PD.BP24Dare.Text = "0,00"
        ' SUM over an empty table returns NULL, so the box falls back to "0,00".
        If Not IsDBNull(rstTransazione.Fields(0).Value) Then
            I_PD.BP24Dare.Text = FormatNumber(rstTransazione.Fields(0).Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        Else
            I_PD.BP24Dare.Text = "0,00"
        End If
        ' The number is read back from the formatted text, so it is already rounded to two
        ' decimals, as displayed.
        Dare = CDbl(I_PD.BP24Dare.Text) + 0
        If Not IsDBNull(rstTransazione.Fields(0).Value) Then
            I_PD.BP24Avere.Text = FormatNumber(rstTransazione.Fields(1).Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        Else
            I_PD.BP24Avere.Text = "0,00"
        End If
        Avere = CDbl(I_PD.BP24Avere.Text) + 0
        BP24Totale = Dare - Avere
        I_PD.BP24Saldo.Text = FormatNumber(BP24Totale, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        rstTransazione.Close()
        ' The project check and price calculation run only after the balance and BP24Totale have
        ' been set.
        BP24ControllaProgetto()
        BP24CalcolaPrezzo()
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(VariabiliComuni.sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Shows the budget for PD_Conto and then the amount already spent. It returns at once when no
    ''' account is set.
    ''' </summary>
    Public Sub BP24CaricaSaldo()
        Dim Saldo As Double

        If IsNt(PD_Conto) Then Exit Sub
        TblInput = "select * from Conti where idconto = " & PD_Conto
        ' From here on, any error shows its message and execution resumes at the next statement.
        On Error GoTo Errore
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ' The budget box is 0 unless the account's Idmastro is 4.
            I_PD.BP24S_budget.Text = 0
            If rrcd0.Fields("Idmastro").Value = 4 Then
                Saldo = 0
                ' A null FirstBudget or Revisions counts as 0. For example, 10000 + 2500 shows
                ' 12500.
                If Not IsDBNull(rrcd0.Fields("FirstBudget").Value) Then
                    Saldo = rrcd0.Fields("FirstBudget").Value
                End If
                If Not IsDBNull(rrcd0.Fields("Revisions").Value) Then
                    Saldo = Saldo + rrcd0.Fields("Revisions").Value
                End If
                I_PD.BP24S_budget.Text = FormatNumber(Saldo, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
            End If
        End If
        rrcd0.Close()

        ' A contact takes precedence, and spending is then computed for that contact alone.
        ' Without a contact, spending is computed by account and PD_ProgR. With neither,
        ' BP24Saldo1 keeps its old text.
        If Not IsNt(PD_Contatto) Then
            I_PD.BP24Saldo1.Text = FormatNumber(Speso_budget(PD_Contatto, 0, 0, 0, 0), 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        Else
            If Not IsNt(PD_ProgR) Then
                I_PD.BP24Saldo1.Text = FormatNumber(Speso_budget(0, PD_Conto, PD_ProgR, 0, 0), 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
            End If
        End If
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Rebuilds this PC's work table from scratch, with NomePc in the name so that each machine has
    ''' its own table. On Error Resume Next lets the DROP fail harmlessly when the table does not
    ''' exist yet.
    ''' </summary>
    Public Sub BP24_InizializzaBusta()
        On Error Resume Next
        sql = "DROP TABLE [TempLggBusta" & NomePc & "] "
        cn.Execute(sql)
        sql = "CREATE TABLE [TempLggBusta" & NomePc & "] ("

        ' The identity column is the idtransazione key that BP24Visualizza looks rows up by.
        sql = sql & vbCrLf & " IDTransazione int  IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ", NumeroTransazione int NULL"
        sql = sql & vbCrLf & ", IdSede int NULL"
        sql = sql & vbCrLf & ", IdProg int NULL"
        sql = sql & vbCrLf & ", IdTipoR int NULL"
        sql = sql & vbCrLf & ", IdStato Int Null"
        sql = sql & vbCrLf & ", Ordine int NULL"
        sql = sql & vbCrLf & ", DataTransazione smalldatetime NULL"
        sql = sql & vbCrLf & ", DataReport smalldatetime NULL"
        sql = sql & vbCrLf & ", DataFattura smalldatetime NULL"
        sql = sql & vbCrLf & ", IDConto int NULL"
        sql = sql & vbCrLf & ", IDContoCp int NULL"
        sql = sql & vbCrLf & ", IdProgetto int NULL"
        sql = sql & vbCrLf & ", IDContatto int NULL"
        sql = sql & vbCrLf & ", IdProgettoRendiconto int NULL"
        sql = sql & vbCrLf & ", Badge nvarchar(20) NULL"
        sql = sql & vbCrLf & ", IdValuta int NULL"
        sql = sql & vbCrLf & ", idGruppo int NULL"
        sql = sql & vbCrLf & ", IdSedeCompetenza int NULL"
        sql = sql & vbCrLf & ", idSedeAmm int NULL"
        sql = sql & vbCrLf & ", idPagamento int NULL"
        sql = sql & vbCrLf & ", Description nvarchar(255) NULL"
        sql = sql & vbCrLf & ", Ref_Nr nvarchar(255) NULL"
        ' The amount columns are NOT NULL with default 0, so their sums in BP24Calcola_balance are
        ' null only when the table is empty.
        sql = sql & vbCrLf & ", ImportoDepositi decimal(18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ", ImportoPrelievi decimal(18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ", EuroDepositi decimal(18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ", EuroPrelievi decimal(18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ", PercOneri decimal(18, 10) NOT NULL Default 0"
        sql = sql & vbCrLf & ", Dare decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", Avere decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", Differenza decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", TassoCambio decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", Spunta smallint NULL"
        sql = sql & vbCrLf & ", Correzione smallint NULL"
        sql = sql & vbCrLf & ", Definito smallint NULL"
        sql = sql & vbCrLf & ", QuotaOng Bit Not Null Default 0"
        sql = sql & vbCrLf & ", NrRes INT NULL"
        sql = sql & vbCrLf & ", Quantita Decimal(12, 2) NULL"
        sql = sql & vbCrLf & ", Prezzo Decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", NrPr nvarchar(20) NULL"
        sql = sql & vbCrLf & ", Acconti Decimal(18,2)  Null "
        sql = sql & vbCrLf & ", Pagamento Decimal(18,2)  Null "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
    End Sub
End Module
