' Event handlers and a loader for a form that corrects asset records. One button deletes the
' underlying transaction, and another validates the purchase fields, computes the amount and the
' procedure, optionally posts to prima nota, then saves. A third validates depreciation fields,
' optionally posts the depreciation entry, saves it and resets the form. The handlers share
' form-level state: the row number N_riga, the transaction number N_transizione, and the C_ codes
' picked in the combos. Each one stops at the first failed check and moves focus to the control
' that needs fixing.
Option Strict Off
Option Explicit On

Partial Friend Class CespitiCorrezione
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "

#End Region

    ''' <summary>
    ''' All three values must pass IsNothing.IsNt before anything is deleted, so Sede_Passaggio is
    ''' required even on the direct SQL path.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        'CANCELLA TRANSAZIONE SOTTOSTANTE
        If IsNothing.IsNt(N_riga) Then Exit Sub

        If IsNothing.IsNt(N_transizione) Then Exit Sub

        If IsNothing.IsNt(Sede_Passaggio) Then Exit Sub

        ' A positive transaction number goes to Controlla_primanota.CancellaPn with its site.
        ' Otherwise only the cespitiammortamenti row with the IdAutoNumber in N_riga is deleted.
        If N_transizione > 0 Then
            Controlla_primanota.CancellaPn(N_transizione, Sede_Passaggio)
        Else
            EseguiSqlComm("delete from cespitiammortamenti where idautonumber=" & N_riga)
        End If
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' The required fields are checked in a fixed order, and focus lands on the first one that
    ''' fails.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        If IsNothing.IsNt(Descrizione.Text) Then Descrizione.Focus() : Exit Sub
        If IsNothing.IsNt(Titolo.Text) Then Titolo.Focus() : Exit Sub
        If IsNothing.IsNt(Marca.Text) Then Marca.Focus() : Exit Sub

        If IsNothing.IsNt(C_Stato) Then DCStato.Focus() : Exit Sub
        If IsNothing.IsNt(C_Valuta) Then DCValute.Focus() : Exit Sub
        If IsNothing.IsNt(Quantita.Text) Then Quantita.Focus() : Exit Sub

        If IsNothing.IsNt(C_Progetto) Then DcProgettoL0.Focus() : Exit Sub
        If IsNothing.IsNt(Prezzo.Text) Then Prezzo.Focus() : Exit Sub
        If IsNothing.IsNt(QuotaAmm.Text) Then QuotaAmm.Focus() : Exit Sub
        If IsNothing.IsNt(C_Conto) Then DCBItem.Focus() : Exit Sub
        If IsNothing.IsNt(C_ContoFondo) Then DcBItemFondo0.Focus() : Exit Sub
        If IsNothing.IsNt(C_ContoQuota) Then DcBItemQuota0.Focus() : Exit Sub
        If IsNothing.IsNt(C_Conservazione) Then DCConservazione.Focus() : Exit Sub


        Dim ValoreConto As Decimal
        ' With Option Strict Off, "+ 0" turns the text into a number. For example, Prezzo 250 and
        ' Quantita 4 give 1000, which FormatNumber shows with two decimals.
        ValoreConto = CDbl(Prezzo.Text + 0) * CDbl((Quantita.Text + 0))
        Importo.Text = FormatNumber(ValoreConto, 2)


        ' When C_Valuta equals 1001 the amount is copied to Euro unchanged. Any other currency
        ' takes its Euro value from Cambio().
        If C_Valuta = 1001 Then
            Euro.Text = FormatNumber(ValoreConto, 2)
        Else
            Euro.Text = FormatNumber(Cambio() * 1, 2)
        End If

        Dim DataDoc As Date
        If Not IsNothing.IsNt(Euro.Text) Then
            ' The first filled date wins, in this order: DataInProcedura, DataTransazione,
            ' DataInstallazione, DataAcquisto. DateSerial rebuilds it from year, month and day,
            ' which drops any time of day.
            If Not IsNothing.IsNt(DataInProcedura.Text) Then
                DataDoc = DateSerial(Year(CDate(DataInProcedura.Text)), Month(CDate(DataInProcedura.Text)), Day(CDate(DataInProcedura.Text)))
            ElseIf Not IsNothing.IsNt(DataTransazione.Text) Then
                DataDoc = DateSerial(Year(CDate(DataTransazione.Text)), Month(CDate(DataTransazione.Text)), Day(CDate(DataTransazione.Text)))
            ElseIf Not IsNothing.IsNt(DataInstallazione.Text) Then
                DataDoc = DateSerial(Year(CDate(DataInstallazione.Text)), Month(CDate(DataInstallazione.Text)), Day(CDate(DataInstallazione.Text)))
            ElseIf Not IsNothing.IsNt(DataAcquisto.Text) Then
                DataDoc = DateSerial(Year(CDate(DataAcquisto.Text)), Month(CDate(DataAcquisto.Text)), Day(CDate(DataAcquisto.Text)))
            End If
            If Not IsNothing.IsNt(DataDoc) Then
                ' The procedure depends on the Euro amount, the document date, and the financer
                ' reached from C_Progetto through F_IdFinanziatore and then F_Finanziatore.
                C_Procedura = FunzioniBudget.F_Procedura(CDbl(Euro.Text), "Euro", DataDoc, 1, FunzioniBudget.F_Finanziatore(FunzioniBudget.F_IdFinanziatore(C_Progetto)))
            Else
                C_Procedura = FunzioniBudget.F_Procedura(CDbl(Euro.Text), "Euro", Today, 1, FunzioniBudget.F_Finanziatore(FunzioniBudget.F_IdFinanziatore(C_Progetto)))
            End If
        End If
        ' The combo shows the description from CespitiProceduraAcquisti when a procedure was
        ' found, or an error text otherwise.
        If Not IsNothing.IsNt(C_Procedura) Then

            DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
        Else
            DcProcAcq.Text = "Parametri valore, Valuta o data errati"
        End If
        ' A negative N_pn asks before posting. A non-negative one posts without asking. Both paths
        ' require a transaction date later than LaDataDef().
        If CDbl(N_pn.Text + 0) < 0 Then
            If MsgBox(S_SalvoPn, vbQuestion + vbYesNo) = vbYes Then
                If IsNothing.IsNt(C_Conto) Then
                    DcProgettoL0.Focus()
                    Exit Sub
                End If
                If IsNothing.IsNt(C_Contatto) Then
                    DcProgettoL0.Focus()
                    Exit Sub
                End If
                If IsNothing.IsNt(Euro) Then
                    Prezzo.Focus()
                    Exit Sub
                End If
                If Not IsDate(DataTransazione.Text) OrElse CDate(DataTransazione.Text) <= LaDataDef() Then DataTransazione.Focus() : Exit Sub
                Registra_PN()
            End If
        Else
            If Not IsDate(DataTransazione.Text) OrElse CDate(DataTransazione.Text) <= LaDataDef() Then DataTransazione.Focus() : Exit Sub


            If IsNothing.IsNt(C_Conto) Then
                DcProgettoL0.Focus()
                Exit Sub
            End If
            If IsNothing.IsNt(C_Contatto) Then
                DcProgettoL0.Focus()
                Exit Sub
            End If
            If IsNothing.IsNt(Euro) Then
                Prezzo.Focus()
                Exit Sub
            End If
            Registra_PN()

        End If

        ' Salvataggio runs even when the user answers No, so the record is saved without a ledger
        ' posting.
        Salvataggio()

    End Sub
    ''' <summary>
    ''' C_Conservazione defaults to 0 when empty. The combo is then loaded from
    ''' CespitiConservazione, with Descrizione shown and ID as the value, sorted by description.
    ''' </summary>
    Private Sub CaricaDcConservazione()
        If IsNothing.IsNt(C_Conservazione) Then C_Conservazione = 0

        sql = "SELECT  "
        sql = sql & vbNewLine & " ID, "
        sql = sql & vbNewLine & " Descrizione "
        sql = sql & vbNewLine & " From CespitiConservazione "
        sql = sql & vbNewLine & " ORDER BY Descrizione"
        CaricaCB(DCConservazione, sql, "Descrizione", "ID")

        On Error GoTo L0
        On Error Resume Next

        ' The displayed text is looked up by ID, so it matches the stored conservation code rather
        ' than the first list entry.
        DCConservazione.Text = CaricaValore("CespitiConservazione", "Descrizione", "ID", C_Conservazione)
        Exit Sub
L0:
        MsgBox(Err.Description)

    End Sub
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If IsNothing.IsNt(C_ProgettoAmm) Then DcProgettoL1.Focus() : Exit Sub
        If IsNothing.IsNt(C_ContoFondoAmm) Then DcBItemFondo1.Focus() : Exit Sub
        If IsNothing.IsNt(C_ContoQuotaAmm) Then DcBItemQuota1.Focus() : Exit Sub

        If IsNothing.IsNt(Descrizione.Text) Then Descrizione.Focus() : Exit Sub
        If IsNothing.IsNt(Titolo.Text) Then Titolo.Focus() : Exit Sub
        If IsNothing.IsNt(Marca.Text) Then Marca.Focus() : Exit Sub

        If IsNothing.IsNt(C_Stato) Then DCStato.Focus() : Exit Sub
        If IsNothing.IsNt(Prezzo.Text) Then Prezzo.Focus() : Exit Sub
        If IsNothing.IsNt(Quantita.Text) Then Quantita.Focus() : Exit Sub

        If IsNothing.IsNt(C_Progetto) Then DcProgettoL0.Focus() : Exit Sub
        If IsNothing.IsNt(Prezzo.Text) Then Prezzo.Focus() : Exit Sub
        If IsNothing.IsNt(ImportoAmm.Text) Then ImportoAmm.Focus() : Exit Sub
        If IsNothing.IsNt(EuroAmm.Text) Then EuroAmm.Focus() : Exit Sub
        ' Each of the depreciation dates must be both a valid date and not empty before the save
        ' can go on.
        If Not IsDate(DataAmm.Text) Then DataAmm.Focus() : Exit Sub
        If IsNothing.IsNt(DataAmm.Text) Then DataAmm.Focus() : Exit Sub

        If Not IsDate(Inizio.Text) Then Inizio.Focus() : Exit Sub
        If IsNothing.IsNt(Inizio.Text) Then Inizio.Focus() : Exit Sub
        If Not IsDate(Fine.Text) Then Fine.Focus() : Exit Sub
        If IsNothing.IsNt(Fine.Text) Then Fine.Focus() : Exit Sub

        If IsNothing.IsNt(C_ContoFondoAmm) Then DcBItemFondo1.Focus() : Exit Sub
        If IsNothing.IsNt(C_ContoQuotaAmm) Then DcBItemQuota1.Focus() : Exit Sub


        ' N_riga is copied here and put back before Registra_PnAmm and again before
        ' SalvataggioAmm. This way both steps work on the row that was selected when the button
        ' was pressed.
        Dim N_riga_Salvata As Long = N_riga
        ' Both branches ask the same question and run the same date and account checks. Posting
        ' happens only on Yes, and only when DataAmm is later than LaDataDef().
        If N_transizione < 0 Then

            If MsgBox(S_SalvoPn, vbQuestion + vbYesNo) = vbYes Then
                If CDate(DataAmm.Text) <= LaDataDef() Then MsgBox(S_WrongDate, vbOKOnly) : DataAmm.Focus() : Exit Sub
                If IsNothing.IsNt(C_Conto) Then DcProgettoL0.Focus() : Exit Sub
                If IsNothing.IsNt(C_Contatto) Then DcProgettoL0.Focus() : Exit Sub
                If IsNothing.IsNt(EuroAmm) Then EuroAmm.Focus() : Exit Sub

                N_riga = N_riga_Salvata
                Registra_PnAmm()
            End If
        Else

            If MsgBox(S_SalvoPn, vbQuestion + vbYesNo) = vbYes Then

                If CDate(DataAmm.Text) <= LaDataDef() Then MsgBox(S_WrongDate, vbOKOnly) : DataAmm.Focus() : Exit Sub
                If IsNothing.IsNt(C_Conto) Then DcProgettoL0.Focus() : Exit Sub
                If IsNothing.IsNt(C_Contatto) Then DcProgettoL0.Focus() : Exit Sub
                If IsNothing.IsNt(EuroAmm) Then EuroAmm.Focus() : Exit Sub

                N_riga = N_riga_Salvata
                Registra_PnAmm()

            End If
        End If

        N_riga = N_riga_Salvata

        ' SalvataggioAmm, Azzera and Ridimensiona run whether or not the posting was confirmed.
        ' Azzera comes after the save, so the fields are read before they are cleared.
        SalvataggioAmm()
        Azzera()
        Ridimensiona()

    End Sub


    ''' <summary>
    ''' The export runs first. The Excel application held in MyXl is then hidden before Salva is
    ''' called.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click

        EsportaInExcel()


        MyXl.Application.Visible = False

        Salva()


    End Sub

End Class
