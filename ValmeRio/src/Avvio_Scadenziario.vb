' Serves as the menu for the payables and receivables schedules. Its buttons either open an Access
' report through AccessReport, or open another form by name through LoadForm and then hide this
' one; some of them call PuliziaScadenziari first. The payment buttons check the
' AB_EmettiPagamenti flag before opening anything. The rebuild buttons ask for confirmation and
' then call RicostruisciScadenziariErrati with mode 0, 1 or 2. Carica_Scadenze_Stipendi writes
' monthly staff debts into FornitoriDebiti and AltriDebiti, using the shared recordsets rrcd0,
' rrcd1 and rrcd2.
Imports ADODB

Friend Class Avvio_Scadenziario
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Counter of the month loop in Carica_Scadenze_Stipendi. The same loop also uses it to compute
    ''' the next payment month-end, so its value after each pass matters.
    ''' </summary>
    Dim i As Double
    Dim Conto_Chiusura As Double
    Dim Conto_Fornitori As Double
    ''' <summary>
    ''' Running position of ProgressBar1 while Carica_Scadenze_Stipendi walks the staff rows. It is
    ''' capped at 100000.
    ''' </summary>
    Dim Passo_attuale As Double
    ''' <summary>
    ''' First holds the personale record count, then is replaced by the step 100000 / count. A value
    ''' of 1 after that marks the single-row branch of the progress logic.
    ''' </summary>
    Dim Passi As Double
	Dim Conto_Apertura As Double
	Dim Conto_BancaP As Double

    Dim Conto_Cassa As String
    Dim Conto_BancaA As String
    Dim Conto_CassaLoco As String
    Dim Conto_BancaALoco As String


    Dim P As Double
    Dim PP As Double

    Dim DataApertura As Date

	''' <summary>
	''' Shows the AppStarting cursor while AccessReport opens the ClientiCrediti report from
	''' Percorso_db, then restores the default cursor. Command15, Command39 and Command6 follow the
	''' same pattern with other report names.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "ClientiCrediti", 2)
		Me.Cursor = Cursors.Default
	End Sub
	''' <summary>
	''' Clears the schedule work data before the payment recording form opens, then hides this menu.
	''' </summary>
	Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
		PuliziaScadenziari()
		Call LoadForm("ScadenziariRegistrazionePagamenti", True)
		Me.Hide()
	End Sub
	Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
        Call LoadForm("preparaEstratticonti", True)
        Me.Hide()
    End Sub
	Private Sub Command12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command12.Click
		PuliziaScadenziari()
		Call LoadForm("frmFornitoriDebiti_C", True)
		Me.Hide()
	End Sub
	''' <summary>
	''' Sets the shared Id_Scelta to 22 before Scegli_Fatture opens. Command7 and Command8 open the
	''' same form with 21.
	''' </summary>
	Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click
		Id_Scelta = 22
        Call LoadForm("Scegli_Fatture", True)
        Me.Hide()
	End Sub
	Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command14.Click
		' When AB_EmettiPagamenti is False, shows the not-authorized message and returns before
		' any form is loaded. Command16, Command4 and Button6 use the same check.
		If Not AB_EmettiPagamenti Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		Call LoadForm("PagamentiDistintaModifica", True)
		Me.Hide()
	End Sub
	Private Sub Command15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command15.Click
		Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "FornitoriDebitiPagamenti", 2)
		Me.Cursor = Cursors.Default
	End Sub
	Private Sub Command16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command16.Click
		If Not AB_EmettiPagamenti Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		Call LoadForm("PagamentiEmissione3", True)
		Me.Hide()
	End Sub
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		PuliziaScadenziari()
        Call LoadForm("frmClientiCrediti_C", True)
        Me.Hide()
	End Sub
	''' <summary>
	''' Closing raises FormClosed, which calls Back_Form.
	''' </summary>
	Private Sub Command27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command27.Click
		Me.Close()
	End Sub
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		PuliziaScadenziari()
        Call LoadForm("frmBloccaFatture", True)
        Me.Hide()
	End Sub
	Private Sub Command39_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command39.Click
		Me.Cursor = Cursors.AppStarting
		AccessReport(Percorso_db, "FornitoriDebiti", 2)
		Me.Cursor = Cursors.Default
	End Sub
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		If Not AB_EmettiPagamenti Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		Call LoadForm("PagamentiEmissione", True)
		Me.Hide()
	End Sub
	Private Sub Command42_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command42.Click
	End Sub
	''' <summary>
	''' The cleanup and Calcola_scadenze_mese both run before ScadenzeMensili is opened, so the
	''' report is launched only after that computation has finished.
	''' </summary>
	Private Sub Command44_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command44.Click
		PuliziaScadenziari()
		Calcola_scadenze_mese()
		Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "ScadenzeMensili", 2)
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        MsgBox(S_WIP())
        Exit Sub
    End Sub
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "ClientiCreditiTutti", 2)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' No is the default button, so pressing Enter cancels, and only Yes starts the rebuild with
    ''' mode 2. If an error occurs, its description is shown and Resume Next continues with the
    ''' following statement. As a result, the cursor reset and the Done message still run after a
    ''' failed rebuild.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error GoTo ERRORE
        If (MsgBox(S_Sicuro() & vbCrLf & S_Distrugge(), MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No) Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        RicostruisciScadenziariErrati(2)
        Me.Cursor = Cursors.Default
        MsgBox("Done !")
        Exit Sub
ERRORE:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same confirmation and error flow as Button1, but it rebuilds with mode 1.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        On Error GoTo ERRORE
        If (MsgBox(S_Sicuro() & vbCrLf & S_Distrugge(), MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No) Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
         RicostruisciScadenziariErrati(1)
        Me.Cursor = Cursors.Default
        MsgBox("Done !")
        Exit Sub
ERRORE:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' On Error Resume Next ignores a failure inside LoadForm, so the menu is hidden even if the
    ''' banks form did not open.
    ''' </summary>
    Private Sub Command32_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command32.Click

        On Error Resume Next
        Call LoadForm("banche")
        Me.Hide()
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        MsgBox("W.I.P !!!!")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Unlike Command32, an error here jumps to ERRORE, shows the message and skips Me.Hide, so the
    ''' menu stays visible.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        On Error GoTo ERRORE

        Call LoadForm("frmDatiAzienda")
        Me.Hide()
        Exit Sub
ERRORE:
        MsgBox(Err.Description)
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click

        If Not AB_EmettiPagamenti Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        ' Resets the shared Id_Distinta to 0 before opening PagamentiEmissione4.
        Id_Distinta = 0
        Call LoadForm("PagamentiEmissione4", True)
        Me.Hide()
    End Sub
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Gated by AB_Inserisci rather than the payment flag used by the other restricted buttons.
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Me.Cursor = Cursors.AppStarting
        Call LoadForm("stati", True)
        Me.Hide()
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Sets Id_Scelta to 21, restores the cursor, then hides the menu after Scegli_Fatture is
    ''' loaded.
    ''' </summary>
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        Me.Cursor = Cursors.AppStarting
       Id_Scelta = 21
       Call LoadForm("Scegli_Fatture", True)
       Me.Cursor = Cursors.Default
       Me.Hide()
    End Sub
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        ' The # suffix makes 21 a Double literal. Unlike Command7, this handler leaves the menu
        ' visible.
        Id_Scelta = 21#
        Call LoadForm("Scegli_Fatture", True)
    End Sub
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        On Error GoTo ERRORE
        ' Mode 0 is the full rebuild, with the same confirmation and Resume Next error handling as
        ' Button1 and Button4.
        If (MsgBox(S_Sicuro() & vbCrLf & S_Distrugge(), MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No) Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        RicostruisciScadenziariErrati(0)
        Me.Cursor = Cursors.Default
        MsgBox("Done !")
        Exit Sub
ERRORE:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Runs each time the form becomes active. When the shared Ripeti flag is set, it clears the
    ''' selected supplier, customer and project ids and resets the flag, so the clearing happens
    ''' once for each time the flag is raised.
    ''' </summary>
    Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error Resume Next
        If Ripeti Then
            Id_Fornitore = 0
            Id_Cliente = 0
            Id_Progetto = 0
            Ripeti = False
        End If
    End Sub
    ''' <summary>
    ''' Translates the captions, puts the version in the title bar and shows the company name, then
    ''' tidies orphan payments and clears the schedules. Only the steps after the title and company
    ''' name run under On Error Resume Next.
    ''' </summary>
    Private Sub Avvio_Scadenziario_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormAvvio_Scadenziario()

        Me.Text = F_Versione()
        Sede_contabilita_aperta()
        On Error Resume Next

        ' Removes FornitoriPagamenti rows whose IDDebito matches no FornitoriDebiti row, so
        ' payments left behind by deleted debts vanish on every load. A failure of this delete is
        ' ignored.
        sql = "Delete From FornitoriPagamenti  Where Not exists(Select IdDebito from FornitoriDebiti WHERE IdDebito  = FornitoriPagamenti.IDDebito)"
        cn.Execute(sql)
        PuliziaScadenziari()
        ' Replaces the caption set by TraduciFormAvvio_Scadenziario with Italian text plus
        ' Nome_Azienda, so this button keeps that text in every language.
        Button5.Text = "Gestione Dati " & Nome_Azienda

    End Sub
    Private Sub Sede_contabilita_aperta()

        Combo1.Text = Nome_Azienda
    End Sub
	''' <summary>
	''' For each personale row of the schedule year or later, writes one supplier debt and three
	''' contribution debts per contract month. Existing rows are matched through a Filter and
	''' updated, not duplicated. Afterwards it deletes the supplier debts, and their payments, of
	''' contacts with idtipoanagrafica above 2 that have no personale row for that year, contact and
	''' project.
	''' </summary>
	Private Sub Carica_Scadenze_Stipendi()
		Dim r As Integer, v As Object
		Dim id_stipendio As Double, id_inps As Object, id_inail As Object, id_Irpef As Object, Id_Tfr As Double, Id_Accantonamento_TFR As Double
		Dim Anno_Scadenza As Object, Data_busta As New Date, Data_cedolino As Object, Data_Pagamento As Object
		Dim id_Fornitore As Double
		Dim Tasso_inps As Object, Tasso_Inail As Object, Tasso_Irpef As Object
		Dim Id_Inps_pagamento As Double, Id_Inail_pagamento As Double, Id_Irpef_pagamento As Double
		' Any failing statement is skipped, so a missing row or null field leaves the target
		' variable as it was and processing goes on.
		On Error Resume Next

		TblInput = "SELECT iddate From  contatorepd"
		rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		rrcd0.MoveFirst()
		' Data_busta is the day after the stored iddate. DateSerial rolls over, so an iddate of 31
		' December gives 1 January of the next year, and that year becomes Anno_Scadenza.
		Data_busta = DateSerial(Year(rrcd0.Fields("iddate").Value), Month(rrcd0.Fields("iddate").Value), Day(rrcd0.Fields("iddate").Value) + 1)
		rrcd0.Close()


		TblInput = "SELECT id, IDConto, tasso, idpagamento From  bustetabellacontiutili "
		With rrcd0
			.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			' Rows are taken by position, not by id: the first row is skipped and the next three
			' are read as INPS, INAIL and IRPEF in the order the query returns them.
			.MoveFirst()
			.MoveNext()
			id_inps = .Fields("idconto").Value
			Tasso_inps = .Fields("Tasso").Value
			If Not IsNt(.Fields("IDPagamento").Value) Then
				Id_Inps_pagamento = .Fields("IDPagamento").Value
			Else
				' A null IDPagamento leaves that payment id at 0 and sets r to 1.
				r = 1
			End If
			.MoveNext()
			id_inail = .Fields("idconto").Value
			Tasso_Inail = .Fields("Tasso").Value
			If Not IsNt(.Fields("IDPagamento").Value) Then
				Id_Inail_pagamento = .Fields("IDPagamento").Value
			Else
				r = 1
			End If
			rrcd0.MoveNext()
			id_Irpef = .Fields("idconto").Value
			Tasso_Irpef = .Fields("Tasso").Value
			If Not IsNt(.Fields("IDPagamento").Value) Then
				Id_Irpef_pagamento = .Fields("IDPagamento").Value
			Else
				r = 1
			End If
			.Close()
		End With
		' When any of the three rates is null, it is derived from the payslips of the year after
		' contatorepd's date. The rate is the contribution total times 100 divided by the
		' deposited salaries. For example, INPS 1,200 over salaries 10,000 gives 12.
		If IsNt(Tasso_inps) Or IsNt(Tasso_Inail) Or IsNt(Tasso_Irpef) Then
			TblInput = "SELECT     YEAR(bustetesta.DataBusta) AS ANNO, " & " SUM(bustetesta.InpsDatore) AS INPS, " & _
					   "          SUM(bustetesta.InailDatore) AS INAIL," & _
					   " SUM(bustetesta.IrpefLorda) AS IRPEF, " & "          SUM(bustedettaglio.eurodepositi) As stipendi " & _
					   " FROM         bustetesta INNER JOIN " & _
					   "          bustedettaglio ON bustetesta.IdBustaPaga = bustedettaglio.IdBusta INNER JOIN " & _
					   "         contatorepd ON YEAR(bustetesta.DataBusta) = YEAR(contatorepd.IdDate) + 1 " & _
					   " GROUP BY YEAR(bustetesta.DataBusta), YEAR(contatorepd.IdDate)"

			rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			' Only the first grouped row is used. When no payslip matches, the Else branch assigns
			' fixed values to all three rates, replacing even a rate that was read from the table.
			If Not rrcd0.EOF Then
				rrcd0.MoveFirst()
				If IsNt(Tasso_inps) Then
					Tasso_inps = (rrcd0.Fields("Inps").Value * 100) / rrcd0.Fields("stipendi").Value
				End If
				If IsNt(Tasso_inail) Then
					Tasso_inail = (rrcd0.Fields("Inail").Value * 100) / rrcd0.Fields("stipendi").Value
				End If
				If IsNt(Tasso_Irpef) Then
					Tasso_Irpef = (rrcd0.Fields("Irpef").Value * 100) / rrcd0.Fields("stipendi").Value
				End If
			Else
				Tasso_inps = 12.6666666666667
				Tasso_inail = 1.33333333333333
				Tasso_Irpef = 22
			End If
			rrcd0.Close()
		End If
		If IsNt(Anno_Scadenza) Then
			Anno_Scadenza = Year(Data_busta)
		End If
		' Equivalent to anno >= Anno_Scadenza, so staff rows of later years are processed as well.
		TblInput = "Select * from personale where anno = " & Anno_Scadenza & " or anno > " & Anno_Scadenza

		rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		' rrcd1 and rrcd2 are opened on whole tables and narrowed with Filter before each lookup
		' in the loop.
		rrcd1.Open("Fornitoridebiti", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		rrcd2.Open("altridebiti", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rrcd0.EOF Then
			' The cursor goes to the last record before RecordCount is read, then back to the
			' first. With 4 rows, Passi becomes 25000 and the bar starts at 25000; with one row,
			' the bar starts at 5000 and Passi stays 1.
			rrcd0.MoveLast()
			Passo_attuale = 0
			Passi = rrcd0.RecordCount
			If Passi = 1 Then
				ProgressBar1.Value = 5000
			Else
				ProgressBar1.Value = 100000 / Passi
				Passi = 100000 / Passi
			End If

			rrcd0.MoveFirst()
		End If

		Do While Not rrcd0.EOF
			' Day 0 of the following month is the last day of the DataStart month, so a DataStart
			' of 15 March gives 31 March.
			Data_Pagamento = DateSerial(Year(rrcd0.Fields("DataStart").Value), Month(rrcd0.Fields("DataStart").Value) + 1, 0)
			' A row with a null contract duration or salary gets no debts, but it still advances
			' the progress bar.
			If Not IsNt(rrcd0.Fields("duratacontratto").Value) And Not IsNt(rrcd0.Fields("salario").Value) Then
				' The loop runs from 1, so duratacontratto = 12 writes 12 month-ends: from the
				' start month to eleven months later. A duration below 1 writes nothing.
				For i = 1 To rrcd0.Fields("duratacontratto").Value
					' Looks for this person's supplier debt for sede 1, the contact and the
					' month-end date. The date is written into the filter text between #
					' delimiters.
					rrcd1.Filter = " idTransazione = " & rrcd0.Fields("Idpersona").Value & " and idsede = " & 1 & " and idFornitore  = " & rrcd0.Fields("idContatto").Value & " and DataEmissione = #" & Data_Pagamento & "#"
					' No match adds a new row; a match is edited in place. Running the generation
					' again therefore overwrites amounts rather than adding rows.
					If rrcd1.EOF Then
						rrcd1.AddNew()
					Else
						rrcd1.MoveFirst()
					End If
					With rrcd1
						.Fields("idtransazione").Value = rrcd0.Fields("Idpersona").Value
						.Fields("descrizione").Value = "Emolumento  " & rrcd0.Fields("cognome").Value
						' The salary becomes the debt amount unchanged, and payment id 1 is fixed
						' for these rows.
						.Fields("ImportoDebito").Value = rrcd0.Fields("salario").Value
						.Fields("idFornitore").Value = rrcd0.Fields("idContatto").Value
						.Fields("IDPagamento").Value = 1
						.Fields("DataEmissione").Value = Data_Pagamento
						.Fields("idsede").Value = 1
					End With
					rrcd1.Update()
					' Requery after each Update refreshes the recordset before the next Filter is
					' set on it.
					rrcd1.Requery()

					'inps
					rrcd2.Filter = " idTransazione = " & rrcd0.Fields("Idpersona").Value & " and idsede = " & 1 & " and idconto  = " & id_inps & " and DataEmissione = #" & Data_Pagamento & "#"
					' The three contribution debts use the same lookup on person, sede 1, account
					' and month-end. They differ only in account id, rate and payment id.
					If rrcd2.EOF Then
						rrcd2.AddNew()
					Else
						rrcd2.MoveFirst()
					End If
					With rrcd2
						.Fields("idtransazione").Value = rrcd0.Fields("Idpersona").Value
						.Fields("descrizione").Value = "Emolumento  " & rrcd0.Fields("cognome").Value
						' Salary times rate divided by 100, rounded to two decimals: a salary of
						' 2,000 at rate 12.5 gives 250.00.
						.Fields("ImportoDebito").Value = Math.Round((rrcd0.Fields("salario").Value * Tasso_inps) / 100, 2)
						.Fields("idconto").Value = id_inps
						' Stays 0 when the table's IDPagamento for this account was null.
						.Fields("IDPagamento").Value = Id_Inps_pagamento
						.Fields("DataEmissione").Value = Data_Pagamento
						.Fields("idsede").Value = 1
					End With
					rrcd2.Update()
					rrcd2.Requery()
					'inail
					rrcd2.Filter = " idTransazione = " & rrcd0.Fields("Idpersona").Value & " and idsede = " & 1 & " and idconto  = " & id_inail & " and DataEmissione = #" & Data_Pagamento & "#"
					If rrcd2.EOF Then
						rrcd2.AddNew()
					Else
						rrcd2.MoveFirst()
					End If
					With rrcd2
						.Fields("idtransazione").Value = rrcd0.Fields("Idpersona").Value
						.Fields("descrizione").Value = "Emolumento  " & rrcd0.Fields("cognome").Value
						' Same computation with the INAIL rate, stored under the INAIL account.
						.Fields("ImportoDebito").Value = Math.Round((rrcd0.Fields("salario").Value * Tasso_Inail) / 100, 2)
						.Fields("idconto").Value = id_inail
						.Fields("IDPagamento").Value = Id_Inail_pagamento
						.Fields("DataEmissione").Value = Data_Pagamento
						.Fields("idsede").Value = 1
					End With
					rrcd2.Update()
					rrcd2.Requery()
					'irpef
					rrcd2.Filter = " idTransazione = " & rrcd0.Fields("Idpersona").Value & " and idsede = " & 1 & " and idconto  = " & id_Irpef & " and DataEmissione = #" & Data_Pagamento & "#"
					If rrcd2.EOF Then
						rrcd2.AddNew()
					Else
						rrcd2.MoveFirst()
					End If
					With rrcd2
						.Fields("idtransazione").Value = rrcd0.Fields("Idpersona").Value
						.Fields("descrizione").Value = "Emolumento  " & rrcd0.Fields("cognome").Value
						' Same computation with the IRPEF rate: a salary of 2,000 at 22 gives
						' 440.00.
						.Fields("ImportoDebito").Value = Math.Round((rrcd0.Fields("salario").Value * Tasso_Irpef) / 100, 2)
						.Fields("idconto").Value = id_Irpef
						.Fields("IDPagamento").Value = Id_Irpef_pagamento
						.Fields("DataEmissione").Value = Data_Pagamento
						.Fields("idsede").Value = 1
					End With
					rrcd2.Update()
					rrcd2.Requery()
					' This advances to the month-end used by the next iteration. With i = 1 it
					' gives the end of the month after DataStart.
					Data_Pagamento = DateSerial(Year(rrcd0.Fields("DataStart").Value), Month(rrcd0.Fields("DataStart").Value) + i + 1, 0)
				Next
			End If

			If Not Passi = 1 Then
				' Adds one step per staff row and caps the total at 100000, so accumulated steps
				' cannot pass that value. In the single-row case the bar is set straight to
				' 100000.
				Passo_attuale += Passi
				If Passo_attuale > 100000 Then
					Passo_attuale = 100000
				End If
				ProgressBar1.Value = Passo_attuale
			Else
				ProgressBar1.Value = 100000
			End If
			rrcd0.MoveNext()
		Loop
		' Close_rrcd runs before rrcd0 is opened again with the cleanup query.
		Call Close_rrcd()

		' Selects supplier debts of contacts whose idtipoanagrafica is above 2 and for which no
		' personale row has the same year, contact and project, the project being compared through
		' idprogettorendiconto.
		sql = "select fornitoridebiti.*,contatti.idtipoanagrafica from fornitoridebiti " & _
			  " inner join contatti on fornitoridebiti.idfornitore = contatti.idcontatto " & _
			  " where not exists " & _
			  " (select * from personale where  personale.anno = " & Anno_Scadenza & " and fornitoridebiti.idFornitore = personale.idcontatto  and fornitoridebiti.idprogettorendiconto = personale.idprogetto) and " & " contatti.idtipoanagrafica > 2"

		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		Do While Not rrcd0.EOF
			' Payments are deleted before their debt, so none is left pointing at a removed
			' IdDebito. These are the same orphans that the load step deletes.
			EseguiSqlComm("delete from fornitoripagamenti where iddebito = " & rrcd0.Fields("idDebito").Value)
			EseguiSqlComm("delete from fornitoridebiti where iddebito = " & rrcd0.Fields("idDebito").Value)
			rrcd0.MoveNext()
		Loop

		Call Close_rrcd()


		' The bar is hidden at the end and is not made visible again anywhere in this class.
		ProgressBar1.Visible = False
	End Sub
	Private Sub Avvio_Scadenziario_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

		Back_Form()

	End Sub


    ''' <summary>
    ''' Picks captions by Id_LinguaClient. EN, ES, PO and FR have their own texts, and any other
    ''' value falls through to Italian. On Error Resume Next makes a failed assignment skip only
    ''' that one caption.
    ''' </summary>
    Private Sub TraduciFormAvvio_Scadenziario()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                _SSTab1_TabPage0.Text = "Debts"
                _SSTab1_TabPage1.Text = "Credits"
                Button1.Text = "Rebuild"
                Button2.Text = "Payment outcome"
                Button3.Text = "Submit RID"
                Button4.Text = "Rebuild"
                Button5.Text = "Basic Info Management"
                Button6.Text = "Sent Funds"
                Button7.Text = "Country"

                Command1.Text = "Credits by date"
                Command10.Text = "Enter BK Payments"
                Command11.Text = "Accounts Receivable"
                Command12.Text = "Managing deadlines"
                Command13.Text = "Ledger"
                Command14.Text = "Submit Payments"
                Command15.Text = "Deb/Creditors"
                Command16.Text = "Payment List"
                Command2.Text = "Managing deadlines"
                Command3.Text = "Lock Invoices"
                Command32.Text = "Manage Banks"
                Command39.Text = "Deb/Creditor"
                Command4.Text = "Compute Payments"
                Command42.Text = "Flows by week"
                Command44.Text = "Monthly flows"

                Command5.Text = "Submit Ri.Ba."
                Command6.Text = "Debitors"
                Command7.Text = "Remind to debitors"
                Command8.Text = "Debitor Account Statement"
                Command9.Text = "Rebuild Everything"

                Label25.Text = "Managing schedule"


                TabPage1.Text = "Payments"
                TabPage2.Text = "Submissions"
                TabPage3.Text = "Prints"


            Case "ES"
                _SSTab1_TabPage0.Text = "Deudas"
                _SSTab1_TabPage1.Text = "Crédito"
                Button1.Text = "Reconstruir"
                Button2.Text = "Resultado del pago"
                Button3.Text = "Emisión  RID"
                Button4.Text = "Reconstruir"
                Button5.Text = "Administracion de COMPAÑIA"
                Button6.Text = "Fondos enviados"
                Button7.Text = "Pays"

                Command1.Text = "Créditos por fecha"
                Command10.Text = "Entrar Pagos"
                Command11.Text = "Cuentas por cobrar"
                Command12.Text = "Gestión de los pagos"
                Command13.Text = "Libro Major"
                Command14.Text = "Emitir pagos"
                Command15.Text = "Deb/Acreedores"
                Command16.Text = "Lista de pagos manuales"
                Command2.Text = "Gestión de los pagos"
                Command3.Text = "Bloquea facturas"
                Command32.Text = "Administrar Bancos"
                Command39.Text = "Deb/Acreedor"
                Command4.Text = "Calcular Pagos"
                Command42.Text = "Flujos de semana"
                Command44.Text = "Flujos mensuales"
                Command5.Text = "Emisión Ri.Ba."
                Command6.Text = "Créditos por fecha"
                Command7.Text = "Recuérdele a debitors"
                Command8.Text = "Estado de Cuenta Cliente"
                Command9.Text = "Reconstruir todo"

                Label25.Text = "Gestión de pago"


                TabPage1.Text = "Pagos"
                TabPage2.Text = "Cobrado"
                TabPage3.Text = "Imprime"
            Case "PO"
                _SSTab1_TabPage0.Text = "Dívidas"
                _SSTab1_TabPage1.Text = "Créditos"
                Button1.Text = "Reconstruir"
                Button2.Text = "Resultado do pagamento"
                Button3.Text = "Emissão RID"
                Button4.Text = "Reconstruir"
                Button5.Text = "Gestão da companhia"
                Button6.Text = "Envio de fundos"
                Button7.Text = "Países"
                Command1.Text = "Programação Cliente"
                Command10.Text = "Entrar Pagamentos"
                Command11.Text = "Contas Recebíveis"
                Command12.Text = "Gestão prazos"
                Command13.Text = "Livro-razão"
                Command14.Text = "Emitir pagamentos"
                Command15.Text = "Cre/Devedores"
                Command16.Text = "Lista de pagamentos manuais"
                Command2.Text = "Gestão prazos"
                Command3.Text = "Bloco de Facturas"
                Command32.Text = "Bancos de Gestão"
                Command39.Text = "Cre/Devedores"
                Command4.Text = "Prepare Pagamentos"
                Command42.Text = "Fluxos semanais"
                Command44.Text = "Os fluxos mensais"
                Command5.Text = "Emissão Ri.Ba."
                Command6.Text = "Programação Cliente"
                Command7.Text = "Lembretes para os clientes"
                Command8.Text = "Extrato de Conta Cliente"
                Command9.Text = "Reconstrua tudo"
                Label25.Text = "Gestão Horários"

                TabPage1.Text = "Pagamentos"
                TabPage2.Text = "Sacado"
                TabPage3.Text = "Impressões"
            Case "FR"
                _SSTab1_TabPage0.Text = "Dettes"
                _SSTab1_TabPage1.Text = "Crédits"
                Button1.Text = "Reconstruire"
                Button2.Text = "Résultat du paiement"
                Button3.Text = "Emizzion RID"
                Button4.Text = "Reconstruire"
                Button5.Text = "Gestion de l'entreprise"
                Button6.Text = "Envoi Fonds"
                Button7.Text = "Pays"
                Command1.Text = "Calendrier clientèle"
                Command10.Text = "Entrez Cont. Paiements"
                Command11.Text = "Comptes Débiteurs"
                Command12.Text = "Gestion des délais"
                Command13.Text = "Grand livre"
                Command14.Text = "Émettre Paiements"
                Command15.Text = "Déb/Créanciers"
                Command16.Text = "Liste de paiement manuel"
                Command2.Text = "Gestion des délais"
                Command3.Text = "Bloquer les factures"
                Command32.Text = "Les banques de gestion"
                Command39.Text = "Déb/Créancier"
                Command4.Text = "Préparer paiements"
                Command42.Text = "Flux semaine"
                Command44.Text = "Les flux mensuels"
                Command5.Text = "Emission Ri.Ba."
                Command6.Text = "Calendrier clientèle"
                Command7.Text = "Rappels pour les clients"
                Command8.Text = "Déclaration de compte client"
                Command9.Text = "Tout reconstruire"
                Label25.Text = "Gestion Horaires"
                TabPage1.Text = "Paiements"
                TabPage2.Text = "Encaissé"
                TabPage3.Text = "Affiches"
            Case Else
                _SSTab1_TabPage0.Text = "Debiti"
                _SSTab1_TabPage1.Text = "Crediti"
                Button1.Text = "Ricostruisci"
                Button2.Text = "Esito Pagamenti"
                Button3.Text = "Emissione RID"
                Button4.Text = "Ricostruisci"
                Button5.Text = "Gestione Azienda"
                Button6.Text = "Invio Fondi"
                Button7.Text = "Stati"

                Command1.Text = "Scadenziario Cliente"
                Command10.Text = "Contabilizza Pagamenti"
                Command11.Text = "Contabilità Clienti"
                Command12.Text = "Gestione scadenze"
                Command13.Text = "Partitario"
                Command14.Text = "Emetti Pagamenti"
                Command15.Text = "Fornitori"
                Command16.Text = "Distinta Manuale Pagamenti"
                Command2.Text = "Gestione scadenze"
                Command3.Text = "Blocca Fatture"
                Command32.Text = "Gestione Banche"
                Command39.Text = "Fornitore"
                Command4.Text = "Prepara Pagamenti"
                Command42.Text = "Flussi  settimanali"
                Command44.Text = "Flussi mensili"
                Command5.Text = "Emissione Ri.Ba."
                Command6.Text = "Scadenziario Clienti"
                Command7.Text = "Solleciti Ai Clienti"
                Command8.Text = "Estratto Conto Cliente"
                Command9.Text = "Ricostruisci Tutto"

                Label25.Text = "Gestione Scadenziari"


                TabPage1.Text = "Pagamenti"
                TabPage2.Text = "Incassi"
                TabPage3.Text = "Stampe"
        End Select
    End Sub

End Class
