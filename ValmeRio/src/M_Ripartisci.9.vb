' Event handlers for a form that splits one stored transaction into parts, plus a routine that
' copies that transaction's balance-sheet rows into a per-PC work table. On load the form empties
' its per-PC temp tables, fills the site and project lists, shows the original transaction, checks
' its dates, loads the temporary split rows and shows the pending total. Enter or Tab in the
' percentage box tidies the value and moves focus to the amount box, whose Enter handler turns the
' percentage into an amount. Enter or Tab in the amount box saves the row and then runs the same
' refresh chain the delete button uses: Calcola_balance, VisualizzaProporzione, Azzera and
' Prepara_inserimento. The handlers share module-level state such as N_transizioneRipartita,
' Sede_PassaggioRipartita, NomePc, cn and the Errore flag.
Partial Friend Class M_Ripartisci
	Inherits System.Windows.Forms.Form

	Private Sub Importo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importo.Enter
		' Both dates must be valid before an amount can be typed, so focus goes back to the first
		' invalid date field.
		If Not IsDate(Data.Text) Then
			Data.Focus()
			Exit Sub
		End If
		If Not IsDate(Data_report.Text) Then
			Data_report.Focus()
			Exit Sub
		End If
		' A missing or non-numeric percentage leaves the amount box as it is. Adding 0 forces the
		' text into a number. For example, a total of 1234,50 at 10 gives 123,45.
		If Not IsNt(Perc.Text) And IsNumeric(Perc.Text) Then
			Importo.Text = FormatNumber(System.Math.Round(TotaleOriginale.Text * (Perc.Text + 0) / 100, 2), 2)
		End If
		With Importo
			' Selecting all the text means the next keystroke replaces the old amount.
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Importo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importo.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Return is key code 13 and 9 is Tab, so either key confirms the amount. Marking the key
        ' as handled keeps it from reaching the text box.
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = 9 Then
			eventArgs.Handled = True
            If IsNumeric(Importo.Text) And Not IsNt(Importo.Text) Then
                ImportoConVirgola = Importo.Text
                ControllaVirgola(ImportoConVirgola)
                Importo.Text = FormatNumber(ImportoConVirgola, 2)
                ' Errore is cleared first so that a flag left over from an earlier step cannot
                ' block this save. Only a failure flagged by Salvataggio stops the refresh.
                Errore = False
                Salvataggio()
                If Errore Then Exit Sub
                ' After a save, the balance, the proportion display and the input fields are
                ' rebuilt in this order, the same sequence Command3_Click runs after a delete.
                Calcola_balance()
                VisualizzaProporzione()
                Azzera()
                Prepara_inserimento()
                ' Any error raised by Ridimensiona is ignored, because the row is already saved at
                ' this point.
                On Error Resume Next
                Ridimensiona()
            Else
                ' Non-numeric or empty input is shown as 0,00 and nothing is saved.
                Importo.Text = FormatNumber(0, 2)
			End If
		End If
	End Sub

	Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
		' Each of the three options clears the other two, which raises their CheckedChanged with
		' Checked False. The item list is reloaded only for the option that became checked, so one
		' click reloads it once.
		If eventSender.Checked Then
			Option11.Checked = False
			Option12.Checked = False
            CaricaDcBItem()
		End If
	End Sub

	Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option12.Checked = False
            CaricaDcBItem()
		End If
	End Sub

	Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option11.Checked = False
            CaricaDcBItem()
		End If
	End Sub

    Private Sub Perc_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Perc.Enter
        If Not IsDate(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If Not IsDate(Data_report.Text) Then
            Data_report.Focus()
            Exit Sub
        End If
        With Perc
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Perc_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Perc.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Invalid input is reset to 0,00, but focus still moves to Importo. Its Enter handler
            ' then recomputes the amount from whatever percentage is shown.
            If IsNumeric(Perc.Text) And Not IsNt(Perc.Text) Then
                ImportoConVirgola = Perc.Text
                ControllaVirgola(ImportoConVirgola)
                Perc.Text = FormatNumber(ImportoConVirgola, 2)
                Importo.Focus()
            Else
                Perc.Text = FormatNumber(0, 2)
                Importo.Focus()
            End If
        End If
    End Sub

    Private Sub Ripartisci_Patrimoniali()
        ' Both the transaction number and the site are needed to select the rows, so nothing
        ' happens without them.
        If IsNt(N_transizioneRipartita) Then Exit Sub
        If IsNt(Sede_PassaggioRipartita) Then Exit Sub
        ' The table name ends with the PC name, so each workstation gets its own work table.
        Dim Tabella As String = "RipartizioneTemp" & NomePc
        ' The table is created only when no table with that name exists, and then emptied, so
        ' every run starts from an empty table.
        sql = "if not exists (select * from sysobjects where name like '" & Tabella & "')  "
        sql &= vbCrLf + " create table " & Tabella & " ("
        sql &= vbCrLf + "  IDTransazione int IDENTITY (1, 1) NOT NULL ,"
        sql &= vbCrLf + "  NumeroTransazioneTemp nvarchar (50)  NULL ,"
        sql &= vbCrLf + "  NumeroTransazione int NULL ,"
        sql &= vbCrLf + "  DataTransazione datetime NULL ,"
        sql &= vbCrLf + "  IDConto int NULL ,"
        sql &= vbCrLf + "  IDContatto int NULL ,"
        sql &= vbCrLf + "  IdValuta int NULL ,"
        sql &= vbCrLf + "  ImportoDepositi Decimal (18,2) NULL  ,"
        sql &= vbCrLf + "  ImportoPrelievi Decimal (18,2) NULL  ,"
        sql &= vbCrLf + "  Description nvarchar (60)  NULL ,"
        sql &= vbCrLf + "  Ref_Nr nvarchar (50)  NULL ,"
        sql &= vbCrLf + "  EuroDepositi Decimal (18,2) NULL  ,"
        sql &= vbCrLf + "  EuroPrelievi Decimal (18,2) NULL  ,"
        sql &= vbCrLf + "  IdProgetto int NULL ,"
        sql &= vbCrLf + "  DataReport datetime NULL ,"
        sql &= vbCrLf + "  Spunta smallint NULL ,"
        sql &= vbCrLf + "  Correzione smallint NULL ,"
        sql &= vbCrLf + "  Definito smallint NULL ,"
        sql &= vbCrLf + "  IdSede int NULL ,"
        sql &= vbCrLf + "  IdProgettoAdmin int NULL ,"
        sql &= vbCrLf + "  idprogettorendiconto int NULL ,"
        sql &= vbCrLf + "  idgruppo int NULL ,"
        sql &= vbCrLf + "  tassocambio decimal(18,6) NULL ,"
        sql &= vbCrLf + "  IDContoCp int NULL ,"
        sql &= vbCrLf + "  IDContattoCp int NULL ,"
        sql &= vbCrLf + "  NumeroFattura int NULL ,"
        sql &= vbCrLf + "  NumeroFatturaAcquisto nvarchar (15)  NULL ,"
        sql &= vbCrLf + "  DataFattura datetime NULL ,"
        sql &= vbCrLf + "  Comodoautonumbersede int NULL ,"
        sql &= vbCrLf + "  ComodoautonumbersedeCp int NULL ,"
        sql &= vbCrLf + "  IdSedeCompetenza int NULL,"
        sql &= vbCrLf + "  IdSedeAmm int NULL,"
        sql &= vbCrLf + "  Proporzione decimal(18,6) NULL"
        sql &= vbCrLf + ") "
        EseguiSqlComm(sql)
        EseguiSqlComm("delete from " & Tabella)
        sql = "select * from partitadoppia "
        sql &= vbCrLf + "  where"
        sql &= vbCrLf + " numerotransazione = " & N_transizioneRipartita
        sql &= vbCrLf + "  and "
        sql &= vbCrLf + " idsede = " & Sede_PassaggioRipartita
        sql &= vbCrLf + "  and exists"
        ' Only rows whose account has a mastro of 2 or 3 are copied.
        sql &= vbCrLf + "  (select idconto from conti where conti.idconto = partitadoppia.idconto and conti.idmastro between 2 and 3 )"
        ' The ADO arguments 3, 3 are a static cursor with optimistic locking, which both reading
        ' and AddNew on the target need.
        rrcd0.Open(sql, cn, 3, 3)
        Dim rrcd As ADODB.Recordset = New ADODB.Recordset
        With rrcd
            .Open(Tabella, cn, 3, 3)
            ' From here a field that cannot be copied is skipped and the row is still added.
            On Error Resume Next
            While Not rrcd0.EOF
                .AddNew()
                .Fields("NumeroTransazioneTemp").Value = rrcd0.Fields("NumeroTransazioneTemp").Value
                .Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
                .Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                .Fields("Description").Value = rrcd0.Fields("Description").Value
                .Fields("Ref_Nr").Value = rrcd0.Fields("Ref_Nr").Value
                .Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
                .Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
                .Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                .Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
                ' Negative amounts are moved to the opposite side as positives. For example,
                ' europrelievi -50 becomes eurodepositi 50 with europrelievi 0. The withdrawal
                ' side is checked before the deposit side, for the euro pair and then for the
                ' currency pair.
                If .Fields("europrelievi").Value < 0 Then
                    .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                    .Fields("europrelievi").Value = 0
                End If
                If .Fields("eurodepositi").Value < 0 Then
                    .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                    .Fields("eurodepositi").Value = 0
                End If
                If .Fields("importoprelievi").Value < 0 Then
                    .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                    .Fields("importoprelievi").Value = 0
                End If
                If .Fields("importodepositi").Value < 0 Then
                    .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                    .Fields("importodepositi").Value = 0
                End If
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                .Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                .Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
                .Fields("Spunta").Value = rrcd0.Fields("Spunta").Value
                .Fields("Correzione").Value = rrcd0.Fields("Correzione").Value
                .Fields("definito").Value = rrcd0.Fields("definito").Value
                .Fields("idsede").Value = rrcd0.Fields("idsede").Value
                .Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
                .Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value
                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                .Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFattura").Value
                .Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("NumerofatturaAcquisto").Value
                .Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
                .Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
                .Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
                .Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
                ' Every copied row starts with a proportion of 0.
                .Fields("Proporzione").Value = 0
                On Error Resume Next
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                ' When IdValuta is 1001, the currency amounts are replaced by the sign-corrected
                ' euro amounts.
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
                .Fields("DValuta").Value = .Fields("importodepositi").Value * 0
                .Fields("AValuta").Value = .Fields("importoprelievi").Value * 0
                .Update()
                rrcd0.MoveNext()
            End While
            .Close()
        End With
        rrcd0.Close()
    End Sub
    Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter moves focus to the project list, but the key is still passed on, since KeyAscii is
        ' not changed.
        If KeyAscii = 13 Then
            DcProgetto.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Errors are ignored here, so a failure while resizing rows never interrupts the grid.
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub
    Private Sub MRipartisci_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormM_Ripartisci()
        'creo la tabella delle ripartizioni per la sede di differenza
        CreaTemp()
        ' Both per-PC working tables are emptied, so splits left from an earlier session do not
        ' show up.
        EseguiSqlComm("delete  from templgg" & NomePc)
        EseguiSqlComm("delete  from templggbis" & NomePc)
        Nrmov.Text = N_transizioneRipartita
        C_Sede = Sede_PassaggioRipartita
        IsBustaPaga = False
        'controllo se si tratta di stipendi
        IsBustaPaga = Controlla_Buste_Paga()
        IsBustaPaga = Controlla_Buste_Paga2024Ripartita()
        On Error Resume Next
        ' The administrative-site list and its label are shown only when UsaSedeAmm returns true.
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label24.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label24.Visible = False
        End If
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        PropOrigine.Text = "0,00"
        VisualizzaOrigine()
        VisualizzaProporzione()
        On Error Resume Next
        ' Site names are shown only when the original has a competence site. An empty
        ' administrative site takes the original's value first.
        If Not IsNt(C_SedeCompetenzaOrigine) Then
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenzaOrigine) Then
                C_SedeAmm = C_sedeAmmOrigine
            End If
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        End If
        Variabile_passaggio = C_Sede
        sql = "SELECT ID,TitoloBreve"
        sql &= vbCrLf + " From progetti   "
        sql &= vbCrLf + " where "
        sql &= vbCrLf + " (chiuso=0 or chiuso is null)"
        ' Only projects that are not closed and whose IdDateProroga is later than the balance date
        ' can be chosen.
        sql &= vbCrLf + " And IdDateProroga > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf + "    ORDER BY Titolobreve"
        CaricaCB(DcProgetto, sql, "titolobreve", "id")
        On Error Resume Next
        Dare.Text = "0,00"
        ' Without an original total there is nothing to split, so the form sets Errore and closes
        ' before any temp data is loaded.
        If IsNt(TotaleOriginale.Text) Then
            MsgBox(S_NoRcd)
            Errore = True
            Close()
            Exit Sub
        Else
            ' If either date cannot be converted, the jump to L0 skips the date check and loading
            ' goes on.
            On Error GoTo L0
            If ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettoOrigine, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                DataInizioElaborazione()
                ' DateSerial carries an overflowing day into the next month, so the day after
                ' LaDataDef is always a valid date. For example, 31 March becomes 1 April. The
                ' form then stops loading without filling the temp rows.
                DataOrigine.Text = DateSerial(DatePart(DateInterval.Year, LaDataDef), DatePart(DateInterval.Month, LaDataDef), DatePart(DateInterval.Day, LaDataDef) + 1)
                DatareportOrigine.Text = DateSerial(DatePart(DateInterval.Year, LaDataDef), DatePart(DateInterval.Month, LaDataDef), DatePart(DateInterval.Day, LaDataDef) + 1)
                Exit Sub
            End If
        End If
L0:
        CaricaTempRipartizioniBis()
        'controllo se ci sono movimenti in sospeso sulla data
        On Error Resume Next
        ' This sums only the rows whose reversal number and site equal their own transaction
        ' number and site, as withdrawals minus deposits.
        sql = "SELECT     "
        sql &= vbCrLf + " SUM(ImportoPrelievi - ImportoDepositi) AS Valuta,"
        sql &= vbCrLf + " SUM(EuroPrelievi - EuroDepositi) AS Euro"
        sql &= vbCrLf + " FROM         "
        sql &= vbCrLf + " TempLggBis" & NomePc
        sql &= vbCrLf + " where   NumeroTransazioneStorno=NumeroTransazione and IdSedeStorno=IdSede"
        Dim rc As New ADODB.Recordset
        Text1.Text = "0,00"
        With rc
            .Open(sql, cn, 3, 3)
            If Not .EOF Then
                ' The pending sum is taken off C_val. For example, C_val 1000 with a sum of 200
                ' shows 200,00 in Text1 and 800,00 in Text2.
                C_val = C_val - .Fields("Valuta").Value
                Text1.Text = FormatNumber(.Fields("Valuta").Value, 2)
                Text2.Text = FormatNumber(C_val, 2)
            End If
            .Close()
        End With
        ' Ripeti is set only when loading reaches the end. The early exits for a missing total or
        ' a wrong date leave it unchanged.
        Ripeti = True
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' N_riga holds the selected temp row, so the button does nothing until a row is picked.
        If IsNt(N_riga) Then Exit Sub
        ' After the row is deleted from this PC's TempLgg table, the same refresh chain as after a
        ' save brings the totals up to date.
        cn.Execute("Delete from TempLgg" & NomePc & " where idtransazione=" & N_riga)
        Calcola_balance()
        VisualizzaProporzione()
        Azzera()
        Prepara_inserimento()
    End Sub
    Private Sub MRipartisci_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Focus starts on the original date, the first field the Enter handlers check.
        DataOrigine.Focus()
    End Sub

End Class
