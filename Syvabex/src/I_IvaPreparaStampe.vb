Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class I_IvaPreparaStampe
    Inherits System.Windows.Forms.Form

	Public WithEvents Mese As TextBox
	Public WithEvents Anno As TextBox
	Public WithEvents Command6 As Button
	Public WithEvents Command3 As Button
	Private WithEvents ShowAllLabel As ToolStripStatusLabel
	
	''' <summary>
	''' Start and end of the period passed to CreaViewLiquidazioneIva by the print handlers;
	''' Command7 overwrites them with the whole year.
	''' </summary>
	Dim DataIn As Date
	Dim Datafin As Date
	Dim DataComodo As Date
	''' <summary>
	''' Period-end date used as the key of the Ivamensile row and stored in
	''' contatorepd.IdDataRiepilogativo.
	''' </summary>
	Dim Mese_Adesso As Date
	Dim Mese_Ultimo As Date
	''' <summary>
	''' Selects the period check: 1 treats Mese as a month (1 to 12), 3 treats it as a quarter (1 to
	''' 4); any other value skips the Mese checks.
	''' </summary>
	Dim Liquidazione As Double
	''' <summary>
	''' Reset to False before ElaboraAnnuale or ElaboraMensile; in Command8 its value afterwards
	''' picks which summary report opens.
	''' </summary>
	Dim DetrazioneDiretta As Boolean
	
	
	
	
	''' <summary>
	''' Keeps the user from moving to the year until a month is entered and it is not above 12.
	''' </summary>
	Private Sub Anno_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Anno.Enter
		If IsNt(Mese.Text) Then
			Call MsgBox("Seleziona il mese")
			Mese.Focus()
			Exit Sub
		End If
		' With Option Strict Off the text is converted to a number for the comparison, so "13" is
		' rejected while "0" passes; text that is not numeric raises a conversion error.
		If Mese.Text > 12 Then
			Call MsgBox("Seleziona il mese")
			Mese.Focus()
			Exit Sub
		End If
		If IsNt(Anno.Text) Then
			
		End If
		With Anno
			' Selects the whole year so that typing replaces it instead of appending.
			.Select(0, Len(.Text))
		End With
	End Sub
	
	
	Private Sub Anno_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Anno.KeyPress
		' Enter (13) and Tab (9) are marked handled so the key is not processed further, and focus
		' jumps to the print button.
		Dim Keyascii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Command6.Focus()
		End If
	End Sub
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.Close()
    End Sub
	
	''' <summary>
	''' Prints the provisional settlement for the chosen month or quarter, without writing any
	''' period data back.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Dim Differenziale As Boolean
        ' Quarterly mode caps Mese at 4 and monthly mode at 12, so the same box holds either a
        ' month or a quarter number.
        Select Case Liquidazione
            Case 1
                If IsNt(Me.Mese.Text) Then
                    Call MsgBox("Seleziona il mese")
                    Me.Mese.Focus()
                    Exit Sub
                End If
                If Me.Mese.Text > 12 Then
                    Call MsgBox("Seleziona il mese")
                    Me.Mese.Focus()
                    Exit Sub
                End If
            Case 3
                If IsNt(Me.Mese.Text) Then
                    Call MsgBox("Seleziona il trimestre")
                    Me.Mese.Focus()
                    Exit Sub
                End If
                If Me.Mese.Text > 4 Then
                    Call MsgBox("Seleziona il trimestre")
                    Me.Mese.Focus()
                    Exit Sub
                End If
        End Select
        If IsNt(Me.Anno.Text) Then
            Call MsgBox("Seleziona l'anno")
            Me.Anno.Focus()
            Exit Sub
        End If
        Differenziale = False
        ' The user's answer becomes the Differenziale flag given to CreaViewLiquidazioneIva.
        If MsgBox("Vuoi dedurre il credito precedente? ", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Differenziale = True
        End If
        Call ElaboraDate()
        CreaViewLiquidazioneIva(DataIn, Datafin, Differenziale)
        Call AccessReport(Percorso_db, "LiquidazioneIvaEuro2023", 2)
        ' Puts the cursor back to the default once the report has been requested.
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	
	''' <summary>
	''' Same checks as Command6, but the period is widened to the whole year.
	''' </summary>
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        If IsNt(Me.Anno.Text) Then
            Call MsgBox("Seleziona l'anno")
            Me.Anno.Focus()
            Exit Sub
        End If
        Dim Differenziale As Boolean
        Select Case Liquidazione
            Case 1
                If IsNt(Me.Mese.Text) Then
                    Call MsgBox("Seleziona il mese")
                    Me.Mese.Focus()
                    Exit Sub
                End If
                If Me.Mese.Text > 12 Then
                    Call MsgBox("Seleziona il mese")
                    Me.Mese.Focus()
                    Exit Sub
                End If
            Case 3
                If IsNt(Me.Mese.Text) Then
                    Call MsgBox("Seleziona il trimestre")
                    Me.Mese.Focus()
                    Exit Sub
                End If
                If Me.Mese.Text > 4 Then
                    Call MsgBox("Seleziona il trimestre")
                    Me.Mese.Focus()
                    Exit Sub
                End If
        End Select
        If IsNt(Me.Anno.Text) Then
            Call MsgBox("Seleziona l'anno")
            Me.Anno.Focus()
            Exit Sub
        End If
        Call ElaboraDate()
        ' Replaces whatever ElaboraDate left in DataIn and Datafin with 1 January to 31 December
        ' of the typed year; for 2023 that is 2023-01-01 to 2023-12-31.
        DataIn = DateSerial(CInt(Anno.Text), 1, 1)
        Datafin = DateSerial(CInt(Anno.Text), 12, 31)
        Differenziale = False
        If MsgBox("Vuoi dedurre il credito precedente? ", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Differenziale = True
        End If
        CreaViewLiquidazioneIva(DataIn, Datafin, Differenziale)
        Call AccessReport(Percorso_db, "LiquidazioneIvaEuro2023", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	
	''' <summary>
	''' Year-end summary: stores 31 December as the summary date, runs ElaboraAnnuale, zeroes null
	''' amounts, prints, then saves the year's totals to Ivamensile.
	''' </summary>
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If IsNt(Me.Anno.Text) Then Exit Sub
        If IsNt(Me.Mese.Text) Then Exit Sub
        TblInput = " select * from contatorepd"
        ' Cursor type 1 (keyset) and lock type 2 allow the first contatorepd row to be edited in
        ' place.
        rrcd0.Open(TblInput, cn, 1, 2, -1) '2 , adLockPessimistic
        Mese_Adesso = DateSerial(CInt(Me.Anno.Text), 12, 31)
        ' Every branch sets Mese_Adesso to 31 December; only the value forced into Mese differs, 4
        ' for quarterly and 12 for monthly.
        If Liquidazione = 3 Then
            Mese_Adesso = DateSerial(CInt(Me.Anno.Text), 12, 31)
            Mese.Text = 4
        Else
            Mese_Adesso = DateSerial(CInt(Me.Anno.Text), 12, 31)
            Mese.Text = 12
        End If
        If Not rrcd0.EOF Then
            rrcd0.MoveFirst()
            ' Only the first contatorepd row is updated; with an empty table nothing is written.
            rrcd0.Fields("IdDataRiepilogativo").Value = Mese_Adesso
            rrcd0.Update()
        End If

        Call Close_rrcd()
        DetrazioneDiretta = False
        Call ElaboraAnnuale()
        ' Nulls in each amount column of liquidazioneiva become 0 before the report and the later
        ' totals read the table.
        Call EseguiSqlComm("update liquidazioneiva set AImponibileValuta = 0 where AImponibileValuta is null")
        Call EseguiSqlComm("update liquidazioneiva set AImponibileEuro = 0 where AImponibileEuro is null")
        Call EseguiSqlComm("update liquidazioneiva set AIvaDeducibile = 0 where AIvaDeducibile is null")
        Call EseguiSqlComm("update liquidazioneiva set AIvaNonDeducibile = 0 where AIvaNonDeducibile is null")
        Call EseguiSqlComm("update liquidazioneiva set VImponibileValuta = 0 where VImponibileValuta is null")
        Call EseguiSqlComm("update liquidazioneiva set VImponibileEuro = 0 where VImponibileEuro is null")
        Call EseguiSqlComm("update liquidazioneiva set VIvaDebito = 0 where VIvaDebito is null")
        Call EseguiSqlComm("update liquidazioneiva set VCorrispettivoValuta = 0 where VCorrispettivoValuta is null")
        Call EseguiSqlComm("update liquidazioneiva set VCorrispettivoEuro = 0 where VCorrispettivoEuro is null")
        Call EseguiSqlComm("update liquidazioneiva set VIvaCorrispettivo = 0 where VIvaCorrispettivo is null")


        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' DetrazioneDiretta, as left by ElaboraAnnuale, chooses between the two summary report
        ' layouts.
        If DetrazioneDiretta Then
            Call AccessReport(Percorso_db, "LiquidazioneIvaRiepilogoEuro", 2)
        Else
            Call AccessReport(Percorso_db, "LiquidazioneIvaRiepilogoEuroND", 2)
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
        If IsNt(Me.Anno.Text) Then Exit Sub
        TblInput = " select * from contatorepd"
        rrcd0.Open(TblInput, cn, 1, 2, -1) '2 , adLockPessimistic

        ' Writes 31 December again to the same field after the report.
        If Not rrcd0.EOF Then
            rrcd0.MoveFirst()
            rrcd0.Fields("IdDataRiepilogativo").Value = Mese_Adesso
            rrcd0.Update()
        End If

        TblInput = "SELECT  "
        ' The CASE turns a null SUM, as on an empty LiquidazioneIva, into 0, so Debito and Credito
        ' below never receive null.
        TblInput = TblInput & " CASE WHEN SUM(AIvaDeducibile) IS NULL THEN 0 ELSE SUM(AIvaDeducibile) END AS IvaCredito, "
        TblInput = TblInput & " CASE WHEN SUM(VIvaDebito) IS NULL  THEN 0 ELSE SUM(VIvaDebito) END AS IvaDebito"
        TblInput = TblInput & " FROM         LiquidazioneIva "
        rrcd2.Open(TblInput, cn, 1, 2, -1) '2 , adLockPessimistic

        ' Looks up the Ivamensile row for the period date so it is updated if present and added if
        ' not.
        TblInput = " select * from Ivamensile where iddata = " & StringaData(Mese_Adesso)
        rrcd1.Open(TblInput, cn, 1, 2, -1) '2 , adLockPessimistic
        ' A new row gets its key date; an existing row has Debito and Credito cleared before the
        ' new totals are written.
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("iddata").Value = Mese_Adesso
            rrcd1.Fields("Debito").Value = 0
            rrcd1.Fields("Credito").Value = 0
        Else
            rrcd1.MoveFirst()
            rrcd1.Fields("Debito").Value = 0
            rrcd1.Fields("Credito").Value = 0
        End If
        ' The date is joined to the text with the default Date-to-string conversion.
        rrcd1.Fields("descrizione").Value = "Liquidazione periodica " & Mese_Adesso
        rrcd1.Fields("Debito").Value = rrcd2.Fields("IvaDebito").Value
        rrcd1.Fields("Credito").Value = rrcd2.Fields("ivaCredito").Value
        ' Positive means a credit balance; for example Credito 1000 and Debito 1500 give a
        ' SaldoCredito of -500.
        rrcd1.Fields("SaldoCredito").Value = rrcd1.Fields("Credito").Value - rrcd1.Fields("Debito").Value
        rrcd1.Fields("Versamento").Value = 0
        rrcd1.Fields("IDPagamento").Value = 0
        rrcd1.Fields("IdBanca").Value = 0
        rrcd1.Fields("idDebito").Value = 0
        rrcd1.Fields("IdCredito").Value = 0
        rrcd1.Update()

        Call Close_rrcd()
        ' From here errors are ignored, so a failure in Ridimensiona or in Close_rrcd does not
        ' interrupt the handler.
        On Error Resume Next
        On Error Resume Next
        Call Ridimensiona()
        Call Close_rrcd()
    End Sub
	
    ''' <summary>
    ''' Final print: after confirmation, prints the period report, runs ElaboraMensile, saves the
    ''' period totals to Ivamensile and moves every IvaSezionale register's next dates to the first
    ''' day after the period.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        ' Answering No leaves every table untouched.
        If MsgBox("Vuoi stampare in definitivo ? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        Dim Differenziale As Boolean
        Select Case Liquidazione
            Case 1
                If IsNt(Me.Mese.Text) Then
                    Call MsgBox("Seleziona il mese")
                    Me.Mese.Focus()
                    Exit Sub
                End If
                If Me.Mese.Text > 12 Then
                    Call MsgBox("Seleziona il mese")
                    Me.Mese.Focus()
                    Exit Sub
                End If
            Case 3
                If IsNt(Me.Mese.Text) Then
                    Call MsgBox("Seleziona il trimestre")
                    Me.Mese.Focus()
                    Exit Sub
                End If
                If Me.Mese.Text > 4 Then
                    Call MsgBox("Seleziona il trimestre")
                    Me.Mese.Focus()
                    Exit Sub
                End If
        End Select
        If IsNt(Me.Anno.Text) Then
            Call MsgBox("Seleziona l'anno")
            Me.Anno.Focus()
            Exit Sub
        End If
        Call ElaboraDate()
        Differenziale = False
        If MsgBox("Vuoi dedurre il credito precedente? ", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Differenziale = True
        End If
        ' The report is printed before ElaboraMensile runs and before the null amounts are zeroed.
        Call CreaViewLiquidazioneIva(DataIn, Datafin, Differenziale)
        Call AccessReport(Percorso_db, "LiquidazioneIvaEuro2023", 2)
        DetrazioneDiretta = False
        Call ElaboraMensile()
        If IsNt(Me.Anno.Text) Then Exit Sub
        If IsNt(Me.Mese.Text) Then Exit Sub
        Call EseguiSqlComm("update liquidazioneiva set AImponibileValuta = 0 where AImponibileValuta is null")
        Call EseguiSqlComm("update liquidazioneiva set AImponibileEuro = 0 where AImponibileEuro is null")
        Call EseguiSqlComm("update liquidazioneiva set AIvaDeducibile = 0 where AIvaDeducibile is null")
        Call EseguiSqlComm("update liquidazioneiva set AIvaNonDeducibile = 0 where AIvaNonDeducibile is null")
        Call EseguiSqlComm("update liquidazioneiva set VImponibileValuta = 0 where VImponibileValuta is null")
        Call EseguiSqlComm("update liquidazioneiva set VImponibileEuro = 0 where VImponibileEuro is null")
        Call EseguiSqlComm("update liquidazioneiva set VIvaDebito = 0 where VIvaDebito is null")
        Call EseguiSqlComm("update liquidazioneiva set VCorrispettivoValuta = 0 where VCorrispettivoValuta is null")
        Call EseguiSqlComm("update liquidazioneiva set VCorrispettivoEuro = 0 where VCorrispettivoEuro is null")
        Call EseguiSqlComm("update liquidazioneiva set VIvaCorrispettivo = 0 where VIvaCorrispettivo is null")
        TblInput = " select * from contatorepd"
        rrcd0.Open(TblInput, cn, 1, 2, -1) '2 , adLockPessimistic
        ' The contatorepd date is set from Mese_Ultimo as it stands here, not from the period end
        ' computed below.
        Mese_Adesso = Mese_Ultimo
        If Not rrcd0.EOF Then
            rrcd0.MoveFirst()
            rrcd0.Fields("IdDataRiepilogativo").Value = Mese_Adesso
            rrcd0.Update()
        End If
        rrcd0.Close()
        If Liquidazione = 3 Then
            ' Day 0 of the month after the period gives the last day of the period: quarter 2
            ' gives DateSerial(y, 7, 0) = 30 June; quarter 4 gives DateSerial(y, 13, 0) = 31
            ' December of the same year.
            Mese_Adesso = DateSerial(CInt(Me.Anno.Text), CInt(CDbl(Me.Mese.Text) * 3 + 1), 0)
        Else
            ' Monthly case: month 2 gives DateSerial(y, 3, 0), the last day of February (28 or
            ' 29).
            Mese_Adesso = DateSerial(CInt(Me.Anno.Text), CInt(CDbl(Me.Mese.Text) + 1), 0)
        End If


        TblInput = "SELECT  "
        TblInput = TblInput & " CASE WHEN SUM(AIvaDeducibile) IS NULL THEN 0 ELSE SUM(AIvaDeducibile) END AS IvaCredito, "
        TblInput = TblInput & " CASE WHEN SUM(VIvaDebito) IS NULL  THEN 0 ELSE SUM(VIvaDebito) END AS IvaDebito"
        TblInput = TblInput & " FROM         LiquidazioneIva "
        rrcd2.Open(TblInput, cn, 1, 2, -1) '2 , adLockPessimistic

        ' Period totals are upserted exactly as in Command8, keyed on the period-end date just
        ' computed.
        TblInput = " select * from Ivamensile where iddata = " & StringaData(Mese_Adesso)
        rrcd1.Open(TblInput, cn, 1, 2, -1) '2 , adLockPessimistic
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("iddata").Value = Mese_Adesso
            rrcd1.Fields("Debito").Value = 0
            rrcd1.Fields("Credito").Value = 0
        Else
            rrcd1.MoveFirst()
            rrcd1.Fields("Debito").Value = 0
            rrcd1.Fields("Credito").Value = 0
        End If
        rrcd1.Fields("descrizione").Value = "Liquidazione periodica " & Mese_Adesso
        rrcd1.Fields("Debito").Value = rrcd2.Fields("IvaDebito").Value
        rrcd1.Fields("Credito").Value = rrcd2.Fields("ivaCredito").Value
        rrcd1.Fields("SaldoCredito").Value = rrcd1.Fields("Credito").Value - rrcd1.Fields("Debito").Value
        rrcd1.Fields("Versamento").Value = 0
        rrcd1.Fields("IDPagamento").Value = 0
        rrcd1.Fields("IdBanca").Value = 0
        rrcd1.Fields("idDebito").Value = 0
        rrcd1.Fields("IdCredito").Value = 0
        rrcd1.Update()
        rrcd1.Close()
        rrcd2.Close()
        TblInput = "SELECT  "
        TblInput = TblInput & " *"
        TblInput = TblInput & " FROM         IvaSezionale "
        With rrcd1
            .Open(TblInput, cn, 1, 2, -1) '2 , adLockPessimistic
            ' Every IvaSezionale row gets the same six dates, so all registers restart together.
            Do While Not .EOF
                ' Month + 1, day 1 is the day after the period end; for 31 December DateSerial
                ' rolls month 13 into 1 January of the next year.
                .Fields("UltimaDataAcquisti").Value = DateSerial(Year(Mese_Adesso), Month(Mese_Adesso) + 1, 1)
                .Fields("UltimaDataVendite").Value = DateSerial(Year(Mese_Adesso), Month(Mese_Adesso) + 1, 1)
                .Fields("UltimaDataAcquistiR").Value = DateSerial(Year(Mese_Adesso), Month(Mese_Adesso) + 1, 1)
                .Fields("UltimaDataVenditeR").Value = DateSerial(Year(Mese_Adesso), Month(Mese_Adesso) + 1, 1)
                .Fields("UltimaDataCorrispettiviV").Value = DateSerial(Year(Mese_Adesso), Month(Mese_Adesso) + 1, 1)
                .Fields("UltimaDataCorrispettiviR").Value = DateSerial(Year(Mese_Adesso), Month(Mese_Adesso) + 1, 1)
                .Update()
                .MoveNext()
            Loop
            .Close()
        End With


        ' Errors from Ridimensiona are ignored, so the cursor reset below still runs.
        On Error Resume Next
        Call Ridimensiona()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	
	Private Sub I_IvaPreparaStampe_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.GotFocus
		' Makes the form visible again whenever it receives focus.
		Visible = True
	End Sub
	
	
	Private Sub I_IvaPreparaStampe_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Errors in Back_Form are ignored so that closing the form always completes.
		On Error Resume Next
		Call Back_Form
	End Sub
End Class
