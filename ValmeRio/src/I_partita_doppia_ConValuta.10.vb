' Handles entry and display of single lines in a double-entry form with currency. Enter in Ref_Nr,
' NrPr, NrRes and Quantita moves focus along the input chain toward the currency combo, and those
' boxes select their text on entry so typing replaces it. Visualizza and VisualizzaDivert load the
' grid's selected idtransazione from the per-machine table TempLgg plus NomePc into the controls
' and into shared fields such as C_Conto, C_Contatto and N_Badge. Azzera and Prepara_inserimento
' clear them for a new entry, and Calcola_balance sums the same table into totals and balances.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Drawing

Partial Friend Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form

	Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Marking the key handled keeps the Enter character out of the box before focus moves on
        ' to NrPr.
        If KeyAscii = 13 Then
			eventArgs.Handled = True
            NrPr.Focus()
		End If
	End Sub

	Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
			eventArgs.Handled = True
            ' Enter picks the next field. It goes to the currency combo under V_vellalor, to NrRes
            ' for accounts where F_Economico is true, and to Quantita otherwise.
            If V_vellalor Then
				DataCombo3.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                DataCombo3.Enabled = True
                DataCombo3.Focus()
            ElseIf Funzioni_leggi_conto_fornitori.F_Economico(C_Conto) Then
                NrRes.Focus()
            Else
                DataCombo3.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                DataCombo3.Enabled = True
                Quantita.Focus()
            End If
        End If
	End Sub

    Private Sub NrPr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NrPr.Enter
        With NrPr
            ' Selecting the whole text on entry lets the user overwrite the old value instead of
            ' appending to it.
            .Select(0, Len(.Text))
        End With
	End Sub

    Private Sub NrRes_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NrRes.Enter
        With NrRes
            .Select(0, Len(.Text))
        End With
	End Sub
	Private Sub NrRes_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrRes.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True

            ' DataCombo3 is enabled and whitened here so the currency combo is usable when
            ' Quantita hands focus to it.
            DataCombo3.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            DataCombo3.Enabled = True
            Quantita.Focus()
        End If
    End Sub

    Private Sub Quantita_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Quantita.Enter
        ' Errors from selecting the text are ignored, so entering the box never raises.
        On Error Resume Next
        With Quantita
            .Select(0, Len(.Text))
        End With
    End Sub
	Private Sub Quantita_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Quantita.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' Only text that passes IsNumeric and is not rejected by IsNt is normalised by
            ' ControllaVirgola and rewritten with two decimals. Anything else is left as typed,
            ' and focus moves to the currency combo in both cases.
            If IsNumeric(Quantita.Text) And Not IsNt(Quantita.Text) Then
                ImportoConVirgola = Quantita.Text
                ControllaVirgola(ImportoConVirgola)
                Quantita.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)
            End If
            DataCombo3.Focus()
        End If
    End Sub
	Private Sub Prepara_inserimento()
		' Azzera already clears the controls and shared fields, including tuttibi. Resetting
		' C_ValutaOld as well drops any currency remembered from the previous line.
		Azzera()
		tuttibi = 0

		Me.Cursor = System.Windows.Forms.Cursors.Default
		C_ValutaOld = 0
        ' From here on errors are ignored, so a failing enable or focus on DCBItem does not stop
        ' preparation.
        On Error Resume Next
        DCBItem.Enabled = True
        DCBItem.Focus()

    End Sub
    Private Sub Visualizza_Valuta()
        ' With a known C_Valuta only its description is looked up. Otherwise the currency is taken
        ' from the first non-null idValuta already present in this machine's TempLgg table.
        If Not IsNt(C_Valuta) Then

            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        Else
            TblInput = "Select idValuta from TempLgg" & NomePc & " where not idValuta is null group by idValuta"
            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' If the temp table holds no currency, reading the field fails and the error is
            ' skipped, so C_Valuta keeps its previous value before the description lookup.
            On Error Resume Next
            C_Valuta = rrcd0.Fields.Item("IdValuta").Value
            rrcd0.Close()
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        End If

    End Sub
    Private Sub Visualizza()
        Dim TblInputSQl As String


        Dim R1 As New ADODB.Recordset

        ' Needs a current grid row. A null idtransazione cell leaves every control as it was.
        N_riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value
        If Not IsNt(N_riga) Then

            TblInputSQl = "Select * from TempLgg" & NomePc & " where idtransazione=" & N_riga

            R1.Open(TblInputSQl, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


            If Not IsNt(R1.Fields.Item("IdGruppo").Value) Then
                C_IdGruppo = R1.Fields.Item("IdGruppo").Value
            End If

            If Not IsNt(R1.Fields.Item("idconto").Value) Then
                C_Conto = R1.Fields.Item("idconto").Value
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            End If

            If Not IsNt(R1.Fields.Item("idContatto").Value) Then
                C_Contatto = R1.Fields.Item("idContatto").Value
                DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            End If

            ' Amounts are copied only when numeric and shown with two decimals. A non-numeric
            ' field leaves the box's previous text, for example "0,00" after Azzera.
            If IsNumeric(R1.Fields("eurodepositi").Value) Then
                Eurodepositi.Text = FormatNumber(R1.Fields("eurodepositi").Value, 2, TriState.False)
            End If

            If IsNumeric(R1.Fields("europrelievi").Value) Then
                Europrelievi.Text = FormatNumber(R1.Fields("europrelievi").Value, 2, TriState.False)
            End If
            If IsNumeric(R1.Fields("importodepositi").Value) Then
                ImportoDepositi.Text = FormatNumber(R1.Fields("importodepositi").Value, 2, TriState.False)
            End If

            If IsNumeric(R1.Fields("importoprelievi").Value) Then
                ImportoPrelievi.Text = FormatNumber(R1.Fields("importoprelievi").Value, 2, TriState.False)
            End If

            If Not IsNt(R1.Fields("Description").Value) Then
                C_descrizione = R1.Fields("Description").Value
                Description.Text = R1.Fields("Description").Value
            End If
            If Not IsNt(R1.Fields("Ref_Nr").Value) Then
                Ref_Nr.Text = R1.Fields("Ref_Nr").Value
            End If
            If Not IsDBNull(R1.Fields("NrPr").Value) Then
                NrPr.Text = R1.Fields("NrPr").Value
            End If
            If Not IsDBNull(R1.Fields("Quantita").Value) Then
                Quantita.Text = R1.Fields("Quantita").Value
            End If

            If Not IsNt(R1.Fields("idprogetto").Value) Then
                C_Progetto = R1.Fields("idprogetto").Value
            End If

            If Not IsNt(R1.Fields("NumerofatturaAcquisto").Value) Then
                NumeroFattura.Text = R1.Fields("NumerofatturaAcquisto").Value
            End If
            If Not IsNt(R1.Fields("DataFattura").Value) Then
                DataFattura.Text = R1.Fields("DataFattura").Value
            End If


            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
            ' Any non-null value in Correzione, whatever it is, ticks the correction box.
            If Not IsNt(R1.Fields("Correzione").Value) Then Check3.CheckState = System.Windows.Forms.CheckState.Checked

            ' Errors are ignored from here on, so a missing nrRes or Badge value does not stop the
            ' record from being closed or the currency from being shown.
            On Error Resume Next
            NrRes.Text = R1.Fields("nrRes").Value

            N_Badge = R1.Fields("Badge").Value

            ' When the row has a badge, the contact combo text is replaced by a LIKE lookup on
            ' Badge, overriding the name set from idContatto above.
            If Not IsNt(N_Badge) Then DataCombo2.Text = CaricaLikeValore("contatti", "nomesocietà", "Badge", N_Badge)

            R1.Close()
            ' Called after the record is closed, because Visualizza_Valuta opens its own query on
            ' the shared recordset rrcd0.
            Visualizza_Valuta()
        End If
    End Sub
	''' <summary>
	''' Loads the selected row as its mirror entry, with deposit and withdrawal columns swapped. For
	''' example, a row with importodepositi 100 and importoprelievi 0 shows ImportoPrelievi 100 and
	''' ImportoDepositi 0, and the euro pair is swapped the same way.
	''' </summary>
	Private Sub VisualizzaDivert()

        Dim TblInputSQl As String


        Dim R1 As New ADODB.Recordset
        N_riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value
        If Not IsNt(N_riga) Then

            TblInputSQl = "Select * from TempLgg" & NomePc & " where idtransazione=" & N_riga

            R1.Open(TblInputSQl, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


            If Not IsNt(R1.Fields("IdGruppo").Value) Then
                C_IdGruppo = R1.Fields("IdGruppo").Value
            End If


            If Not IsNt(R1.Fields("idconto").Value) Then
                C_Conto = R1.Fields("idconto").Value
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            End If

            If Not IsNt(R1.Fields("idContatto").Value) Then
                C_Contatto = R1.Fields("idContatto").Value
                DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            End If

            Visualizza_Valuta()

            If IsNumeric(R1.Fields("eurodepositi").Value) Then Europrelievi.Text = FormatNumber(R1.Fields("eurodepositi").Value, 2, TriState.False)
            If IsNumeric(R1.Fields("europrelievi").Value) Then Eurodepositi.Text = FormatNumber(R1.Fields("europrelievi").Value, 2, TriState.False)
            If IsNumeric(R1.Fields("importodepositi").Value) Then ImportoPrelievi.Text = FormatNumber(R1.Fields("importodepositi").Value, 2, TriState.False)
            If IsNumeric(R1.Fields("importoprelievi").Value) Then ImportoDepositi.Text = FormatNumber(R1.Fields("importoprelievi").Value, 2, TriState.False)


            If Not IsNt(R1.Fields("Description").Value) Then
                C_descrizione = R1.Fields("Description").Value
                Description.Text = R1.Fields("Description").Value
            End If
            If Not IsNt(R1.Fields("Ref_Nr").Value) Then
                Ref_Nr.Text = R1.Fields("Ref_Nr").Value
            End If
            If Not IsDBNull(R1.Fields("NrPr").Value) Then
                NrPr.Text = R1.Fields("NrPr").Value
            End If
            If Not IsDBNull(R1.Fields("Quantita").Value) Then
                Quantita.Text = R1.Fields("Quantita").Value
            End If


            If Not IsNt(R1.Fields("idprogetto").Value) Then
                C_Progetto = R1.Fields("idprogetto").Value
            End If

            If Not IsNt(R1.Fields("NumerofatturaAcquisto").Value) Then
                NumeroFattura.Text = R1.Fields("NumerofatturaAcquisto").Value
            End If
            If Not IsNt(R1.Fields("DataFattura").Value) Then
                DataFattura.Text = R1.Fields("DataFattura").Value
            End If

            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
            If Not IsNt(R1.Fields("Correzione").Value) Then Check3.CheckState = System.Windows.Forms.CheckState.Checked
            ' A non-null IdProgettoAdmin replaces the contact taken from idContatto and relabels
            ' the combo "Donor". Azzera restores the "Contatto" label.
            If Not IsDBNull(R1.Fields("IdProgettoAdmin").Value) Then
                C_Contatto = R1.Fields("IdProgettoAdmin").Value
                Label5.Text = "Donor"
                DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            End If

            On Error Resume Next
            ' Badge is only stored in N_Badge here. Unlike Visualizza, it does not change the
            ' contact combo.
            N_Badge = R1.Fields("Badge").Value


            R1.Close()
            ' N_riga is reset to 0 only here, after the mirror row has been loaded.
            N_riga = 0
        End If
    End Sub
    Private Sub Azzera()
        On Error Resume Next

        DCBItem.Text = "Seleziona"
        DCBItem.Text = "Seleziona"
        DataCombo2.Text = "Seleziona"

        On Error Resume Next

        ' Amount boxes are reset to the comma-decimal text "0,00", the same form Calcola_balance
        ' writes when a sum is null.
        Eurodepositi.Text = "0,00"
        Europrelievi.Text = "0,00"
        ImportoDepositi.Text = "0,00"
        ImportoPrelievi.Text = "0,00"
        Quantita.Text = ""
        NrRes.Text = ""
        C_Conto = 0
        C_IdGruppo = 0
        C_Contatto = 0
        N_Badge = ""
        tuttibi = 0
        ' The project combo is reset to the title of C_ProgettoRendiconto rather than being left
        ' blank.
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

        Me.Cursor = System.Windows.Forms.Cursors.Default
        On Error Resume Next

        ' ISNULL keeps a contact without a badge in the list under its company name, since
        ' concatenating a NULL badge would otherwise blank the whole label.
        sql = "SELECT  IdContatto, NomeSocietà + ' ' + ISNULL(Badge, '') as nomesocietà From contatti"
        sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + ISNULL(Badge, '')"
        CaricaCB2(DataCombo2, sql, "nomesocietà", "idcontatto")

        On Error Resume Next

        Label5.Text = "Contatto"

    End Sub
    Private Sub Calcola_balance()

        Dim DepositiEuro As Double
        Dim PrelieviEuro As Double

        Dim Depositi As Double
        Dim Prelievi As Double

        Dim R1 As New ADODB.Recordset

        ' Sums cover every row of this machine's temp table. On an empty table the sums come back
        ' NULL and the fields show "0,00".
        R1.Open("SELECT Sum(importoDepositi) AS SommaDiDepositi, Sum(importoPrelievi) AS SommaDiPrelievi,Sum(euroDepositi) AS SommaDieuroDepositi, Sum(euroPrelievi) AS SommaDieuroPrelievi FROM templgg" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Euroavere.Text = "0,00"
        Eurodare.Text = "0,00"

        If Not IsDBNull(R1.Fields.Item(0).Value) Then
            Dare.Text = FormatNumber(R1.Fields.Item(0).Value, 2, TriState.False)
        Else
            Dare.Text = "0,00"
        End If
        ' Each total is parsed back from its two-decimal text, so the balance uses the rounded
        ' figures shown on screen.
        Prelievi = CDbl(Dare.Text) + 0.0#
        If Not IsDBNull(R1.Fields.Item(1).Value) Then
            avere.Text = FormatNumber(R1.Fields.Item(1).Value, 2, TriState.False)
        Else
            avere.Text = "0,00"
        End If

        Depositi = CDbl(avere.Text) + 0.0#

        ' The balance is the sum of importoDepositi minus the sum of importoPrelievi. For example,
        ' 150,00 and 100,00 give saldo 50,00, and swapping them gives -50,00.
        Totale = Prelievi - Depositi
        saldo.Text = FormatNumber(Totale, 2, TriState.False)
        If Not IsDBNull(R1.Fields.Item(2).Value) Then
            Eurodare.Text = FormatNumber(R1.Fields.Item(2).Value, 2, TriState.False)
        Else
            Eurodare.Text = "0,00"
        End If

        PrelieviEuro = CDbl(Eurodare.Text) + 0.0#

        If Not IsDBNull(R1.Fields.Item(3).Value) Then
            Euroavere.Text = FormatNumber(R1.Fields.Item(3).Value, 2, TriState.False)
        Else
            Euroavere.Text = "0,00"
        End If

        R1.Close()

        DepositiEuro = CDbl(Euroavere.Text) + 0.0#
        ' The euro balance follows the same rule from euroDepositi minus euroPrelievi and is kept
        ' as a Decimal in Totale_e.
        Totale_e = CDec(PrelieviEuro - DepositiEuro)
        saldoeuro.Text = FormatNumber(Totale_e, 2, TriState.False)
    End Sub

End Class
