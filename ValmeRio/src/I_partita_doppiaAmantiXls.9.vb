' Copies double-entry movements from partitadoppia into a work table whose name ends with this
' PC's name, and saves or prints entries from that form. Command2 builds a filtered query of
' deposit rows from the checked filters. For each deposit row it looks up the withdrawal rows of
' the same transaction and site. It writes one combined row per withdrawal into the work table,
' then reloads the grid. NomeTabella, set in Command2, is reused by Command3 for printing, while
' Command4 and Command5 reset or fill shared globals that other forms read.
Imports ADODB

Partial Friend Class I_partita_doppiaAmantiXls
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown only while Command2 imports, and advanced once per deposit row read.
    ''' </summary>
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If MsgBox(S_Q_ImportBK, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        ProgressBar1.Visible = True
        ' The work table name is built from the PC name, so each machine fills its own table;
        ' Command3 prints from the same table.
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(ApriDbSede.NomePc)
        sql = "select * from partitadoppia where  "
        ' Skips any transaction and site pair already in the work table, so running the import
        ' again adds only pairs that are not there yet.
        sql = sql & vbCrLf & " not exists (select  numerotransazione,idsede from " & NomeTabella
        sql = sql & vbCrLf & " where " & NomeTabella & ".numerotransazione = partitadoppia.numerotransazione " & " and  " & NomeTabella & ".idsede = partitadoppia.idsede)"
        ' Only rows carrying a deposit amount, in either currency column, drive the import;
        ' withdrawals are fetched later per transaction.
        sql = sql & vbCrLf & " and (importodepositi > 0 or Eurodepositi > 0)"
        If Not IsNt(Check1.CheckState) Then
            If Not IsNt(C_ProgettoF) Then
                ' The base query already contains "where", so this test finds it and the clause is
                ' joined with " and ("; the jump to ok1 with " where (" is used only when no where
                ' is present. The same pattern repeats for every filter below.
                If Not InStr(1, LCase(sql), "where") = 0 Then
                Else
                    sql = sql & vbCrLf & "  where ("
                    GoTo ok1
                End If
                sql = sql & vbCrLf & " and ("
ok1:
                sql = sql & vbCrLf & " IDprogettorendiconto= " & C_ProgettoF
                sql = sql & vbCrLf & ")"

            End If
        End If


        If Not IsNt(Check2.CheckState) Then
            ' With both dates, a between range is used; with only one, a strict greater-than or
            ' less-than on the value from MaggioreStringaData is used; with neither, no date
            ' filter is added.
            If Not IsNt(StartDate) And Not IsNt(EndDate) Then

                If Not InStr(1, LCase(sql), "where") = 0 Then
                Else
                    sql = sql & vbCrLf & "  where ("
                    GoTo ok2
                End If
                sql = sql & vbCrLf & " and ("
ok2:
                sql = sql & vbCrLf & " datatransazione between  " & StringaData(CDate(StartDate.Text)) & " and " & StringaData(CDate(EndDate.Text))
                sql = sql & vbCrLf & ")"
            Else
                If Not IsNt(StartDate) Then

                    If Not InStr(1, LCase(sql), "where") = 0 Then
                    Else
                        sql = sql & vbCrLf & "  where ("
                        GoTo ok3
                    End If
                    sql = sql & vbCrLf & " and ("
ok3:
                    sql = sql & vbCrLf & " datatransazione > " & " " & MaggioreStringaData(CDate(StartDate.Text))
                    sql = sql & vbCrLf & ")"

                Else
                    If Not IsNt(EndDate) Then

                        If Not InStr(1, LCase(sql), "where") = 0 Then
                        Else
                            sql = sql & vbCrLf & "  where ("
                            GoTo ok4
                        End If
                        sql = sql & vbCrLf & " and ("
ok4:
                        sql = sql & vbCrLf & " datatransazione < " & " " & MaggioreStringaData(CDate(EndDate.Text))
                        sql = sql & vbCrLf & ")"
                    End If
                End If

            End If
        End If
        ' Check3, Check10 and Check4 all filter by the same combo C_SedeAmmF, each against a
        ' different site column, and ticking several ANDs them together.
        If Not IsNt(Check3.CheckState) Then
            If Not IsNt(C_SedeAmmF) Then

                If Not InStr(1, LCase(sql), "where") = 0 Then
                Else
                    sql = sql & vbCrLf & "  where ("
                    GoTo ok100
                End If
                sql = sql & vbCrLf & " and ("
ok100:
                sql = sql & vbCrLf & " IDsedecompetenza= " & C_SedeAmmF
                sql = sql & vbCrLf & ")"
            End If
        End If
        If Not IsNt(Check10.CheckState) Then
            If Not IsNt(C_SedeAmmF) Then

                If Not InStr(1, LCase(sql), "where") = 0 Then
                Else
                    sql = sql & vbCrLf & "  where ("
                    GoTo ok200
                End If
                sql = sql & vbCrLf & " and ("
ok200:
                sql = sql & vbCrLf & " IDsede= " & C_SedeAmmF
                sql = sql & vbCrLf & ")"
            End If
        End If
        If Not IsNt(Check4.CheckState) Then
            If Not IsNt(C_SedeAmmF) Then

                If Not InStr(1, LCase(sql), "where") = 0 Then
                Else
                    sql = sql & vbCrLf & "  where ("
                    GoTo ok5
                End If
                sql = sql & vbCrLf & " and ("
ok5:
                If Not IsNt(C_SedeAmmF) Then
                    sql = sql & vbCrLf & " IDsedeamm= " & C_SedeAmmF
                End If
                sql = sql & vbCrLf & ")"
            End If
        End If
        ' A contact matches whether it appears as the counterpart contact or the main contact of
        ' the row.
        If Not IsNt(Check5.CheckState) Then
            If Not IsNt(C_ContattoF) Then

                If Not InStr(1, LCase(sql), "where") = 0 Then
                Else
                    sql = sql & vbCrLf & "  where ("
                    GoTo ok6
                End If
                sql = sql & vbCrLf & " and ("
ok6:
                sql = sql & vbCrLf & " IdContattoCP= " & C_ContattoF & " OR "
                sql = sql & vbCrLf & " IdContatto= " & C_ContattoF
                sql = sql & vbCrLf & " )"
            End If
        End If
        ' An account matches whether it appears as the counterpart account or the main account of
        ' the row.
        If Not IsNt(Check7.CheckState) Then
            If Not IsNt(C_ContoF) Then

                If Not InStr(1, LCase(sql), "where") = 0 Then
                Else
                    sql = sql & vbCrLf & "  where ("
                    GoTo ok7
                End If
                sql = sql & vbCrLf & " and ("
ok7:
                sql = sql & vbCrLf & " IdContoCP= " & C_ContoF & " OR "
                sql = sql & vbCrLf & " IdConto= " & C_ContoF
                sql = sql & vbCrLf & " )"
            End If
        End If
        If Not IsNt(Check8.CheckState) Then
            If Not IsNt(DescriptionF) Then

                If Not InStr(1, LCase(sql), "where") = 0 Then
                Else
                    sql = sql & vbCrLf & "  where ("
                    GoTo ok8
                End If
                sql = sql & vbCrLf & " and ("
ok8:
                ' Single quotes in the search text are doubled so the text stays inside the SQL
                ' literal; it matches anywhere in the description or the reference number.
                sql = sql & vbCrLf & " description like '%" & Replace(DescriptionF.Text, "'", "''") & "%' or ref_nr like '%" & Replace(DescriptionF.Text, "'", "''") & "%' or "
                sql = sql & vbCrLf & " description like '%" & Replace(DescriptionF.Text, "'", "''") & "%' or ref_nr like '%" & Replace(DescriptionF.Text, "'", "''") & "%'  "
                sql = sql & vbCrLf & ")"

            End If
        End If
        Dim x As Integer
        If Not IsNt(Check9.CheckState) Then
            If Not IsNt(ImportoF) Then

                If Not InStr(1, LCase(sql), "where") = 0 Then
                Else
                    sql = sql & vbCrLf & "  where ("
                    GoTo ok9
                End If
                sql = sql & vbCrLf & " and ("
ok9:
                ' The amount is scaled by 100 into an Integer, so for example 12.34 becomes 1234
                ' and is compared against each amount column times 100.
                x = CDbl(ImportoF.Text) * 100


                sql = sql & vbCrLf & " eurodepositi *100 = " & x & " or "

                sql = sql & vbCrLf & " europrelievi * 100=" & x & " or "

                sql = sql & vbCrLf & " importodepositi*100 = " & x & " or "
                sql = sql & vbCrLf & " importoprelievi *100 = " & x & "  "

                sql = sql & vbCrLf & ")"
            End If
        End If
        ' Ordering by transaction then site keeps the rows of one transaction together in the
        ' copy.
        sql = sql & vbCrLf & " order by numerotransazione, idsede"
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd2.EOF = False Then
            PP = 0
            P = 0
            ' The cursor moves to the last row so that RecordCount covers the full set before it
            ' is used; MoveFirst then returns to the start for the copy loop.
            rrcd2.MoveLast()

            ' Step per row: a Maximum of 100 with 400 rows gives 0.25 per deposit row.
            P = ProgressBar1.Maximum / rrcd2.RecordCount
            ' Above 2000 rows the user must confirm twice, and either No closes the recordsets and
            ' stops. Above 40000 rows a different notice is shown than for 2001 to 40000 rows.
            If rrcd2.RecordCount > 2000 Then
                If MsgBox(S_RicMolteRghe, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Close_rrcd()
                    Exit Sub
                End If
                If MsgBox(S_Sicuro, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Close_rrcd()
                    Exit Sub
                End If

                If rrcd2.RecordCount > 40000 Then
                    MsgBox(S_BuonPranzo)
                Else
                    MsgBox(S_BuonCaffe)
                End If
            End If
            rrcd2.MoveFirst()

        End If
        ' The work table is opened directly by name with an optimistic lock, so AddNew and Update
        ' write new rows into it.
        rrcd1.Open(NomeTabella, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)


        ' For each deposit row, its matching withdrawal rows are fetched. A transaction with one
        ' deposit line and two withdrawal lines therefore adds two rows.
        Do Until rrcd2.EOF
            With rrcd1
                sql = "select * from partitadoppia"
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " numerotransazione = " & rrcd2.Fields("numerotransazione").Value
                sql = sql & vbCrLf & " and idsede = " & rrcd2.Fields("idsede").Value
                sql = sql & vbCrLf & " and (importoprelievi > 0 or Europrelievi > 0)"

                rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                Do Until rrcd3.EOF
                    .AddNew()
                    ' Counterpart badge, account and contact come from the withdrawal row; every
                    ' other field comes from the deposit row.
                    .Fields("badgecp").Value = rrcd3.Fields("Badge").Value
                    .Fields("idcontocp").Value = rrcd3.Fields("idconto").Value
                    .Fields("IDContattoCp").Value = rrcd3.Fields("idContatto").Value
                    .Fields("numerotransazione").Value = rrcd2.Fields("numerotransazione").Value
                    .Fields("idsede").Value = rrcd2.Fields("idsede").Value
                    .Fields("idsedeamm").Value = rrcd2.Fields("idsedeamm").Value
                    .Fields("idsedecompetenza").Value = rrcd2.Fields("idsedecompetenza").Value
                    .Fields("NumeroTransazioneTemp").Value = rrcd2.Fields("NumeroTransazioneTemp").Value
                    .Fields("dataTransazione").Value = rrcd2.Fields("dataTransazione").Value
                    .Fields("datareport").Value = rrcd2.Fields("datareport").Value
                    .Fields("DataFattura").Value = rrcd2.Fields("DataFattura").Value
                    .Fields("idconto").Value = rrcd2.Fields("idconto").Value
                    .Fields("idContatto").Value = rrcd2.Fields("idContatto").Value
                    .Fields("Badge").Value = rrcd2.Fields("Badge").Value
                    .Fields("IdValuta").Value = rrcd2.Fields("IdValuta").Value
                    .Fields("importodepositi").Value = rrcd2.Fields("importodepositi").Value
                    .Fields("eurodepositi").Value = rrcd2.Fields("eurodepositi").Value
                    ' Withdrawal amounts are zeroed, so each added row carries only the deposit
                    ' amounts.
                    .Fields("importoprelievi").Value = 0
                    .Fields("europrelievi").Value = 0
                    .Fields("Description").Value = rrcd2.Fields("Description").Value
                    .Fields("ref_nr").Value = rrcd2.Fields("ref_nr").Value
                    .Fields("idprogetto").Value = rrcd2.Fields("idprogetto").Value
                    .Fields("Spunta").Value = rrcd2.Fields("Spunta").Value
                    .Fields("Correzione").Value = rrcd2.Fields("Correzione").Value
                    .Fields("definito").Value = rrcd2.Fields("definito").Value
                    .Fields("idprogettorendiconto").Value = rrcd2.Fields("idprogettorendiconto").Value
                    ' IdGruppo is derived from the account just written to the new row, not read
                    ' from the source.
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                    .Update()
                    rrcd3.MoveNext()
                Loop
                ' The withdrawal recordset is closed on every pass because the same object is
                ' reopened for the next deposit row.
                rrcd3.Close()
            End With
            ' Resets the bar before the value would pass Maximum, because assigning a value above
            ' Maximum to a ProgressBar throws.
            If PP + P > ProgressBar1.Maximum Then PP = 0
            PP = PP + P
            ProgressBar1.Value = PP
            rrcd2.MoveNext()
        Loop
        ProgressBar1.Visible = False
        Close_rrcd()
        ' The grid is reloaded from the work table; any error raised while resizing afterwards is
        ' ignored.
        LeggiTabella()
        On Error Resume Next
        Ridimensiona()
    End Sub
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' Nothing is printed until a row has been picked for printing.
        If IsNt(N_rigaStampa) Then Exit Sub
        Cursor = Cursors.AppStarting
        ' First the print data for the chosen row is prepared from the work table, then the report
        ' is opened from the Access database. A busy cursor shows while both run.
        CreaStampaRegistrazionePd(N_rigaStampa, NomeTabella)
        AccessReport(Percorso_db, "dbo_StampaRicevutaTabella", 2)
        Cursor = Cursors.Default
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' Closing clears the shared transaction, site and row values so the next form opened does
        ' not inherit them.
        Close()
        N_transizione = 0
        Sede_Passaggio = 0
        N_riga = 0
    End Sub
    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        ' Checks run in this order and stop at the first missing value, moving focus to the
        ' control that must be filled; both site values send focus to ComboSede.
        If IsNt(C_Progetto) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(C_Sede) Then
            ComboSede.Focus()
            Exit Sub
        End If
        If IsNt(C_SedeAmm) Then
            ComboSede.Focus()
            Exit Sub
        End If
        If IsNt(C_Conto) Then
            DCBItem.Focus()
            Exit Sub
        End If
        If IsNt(Description) Then
            Description.Focus()
            Exit Sub
        End If
        If IsNt(C_valuta) Then
            DataCombo4.Focus()
            Exit Sub
        End If
        If IsNt(Account) Then
            Account.Focus()
            Exit Sub
        End If
        If IsNt(C_contoCp) Then
            DcBitemCp.Focus()
            Exit Sub
        End If
        If IsNt(Data) Then
            Data.Focus()
            Exit Sub
        End If
        If IsNt(Data_report) Then
            Data_report.Focus()
            Exit Sub
        End If
        If Not IsDate(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If Not IsDate(Data_report.Text) Then
            Data_report.Focus()
            Exit Sub
        End If


        ' Focus goes to Data even when it is the report date that fails.
        If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If
        If IsNt(Data_report.Text) Or Not IsDate(Data_report.Text) Then
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If
        ' Id_Progetto is set before the date checks and cleared again after a co-financed save.
        Id_Progetto = C_Progetto
        ' The transaction date is checked alone and then together with the report date, each once
        ' for the admin site and once with 0 as the site argument; any failure stops the save.
        If ControllaDate(CDate(Data.Text), CDate(Data.Text), C_Progetto, C_SedeAmm) = False Then
            Data.Focus()
            Exit Sub
        End If
        If ControllaDate(CDate(Data.Text), CDate(Data.Text), C_Progetto, 0) = False Then
            Data.Focus()
            Exit Sub
        End If
        If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_Progetto, C_SedeAmm) = False Then
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If
        If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_Progetto, 0) = False Then
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If
        ' When the account or counterpart account uses badges and none is chosen, the badge combo
        ' is shown and focused and the save stops; the user must press the button again.
        If F_UsaBadge(C_Conto) And IsNt(N_Badge) Then
            Label15.Text = "Badge"
            DataCombo2.Enabled = True
            DataCombo2.Visible = True
            DataCombo2.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            DataCombo2.Focus()
            Exit Sub
        End If
        If F_UsaBadge(C_contoCp) And IsNt(N_BadgeCp) Then
            Label15.Text = "Badge"
            DataCombo1.Enabled = True
            DataCombo1.Visible = True
            DataCombo1.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            DataCombo1.Focus()
            Exit Sub
        End If
        ' The global site id is loaded only when it is still empty, before saving.
        If IsNt(Id_SedeGlobale) Then IdSedeGlobal()
        Salvataggio()
        ' Errors from restoring the grid position and selection are ignored, for example when pos
        ' is outside the rows now shown.
        On Error Resume Next
        DataGrid2.FirstDisplayedScrollingRowIndex = pos
        DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid2.Rows(0).Selected = False
        DataGrid2.Rows(pos).Selected = True
        ' For co-financed entries the saved transaction number is passed as a one-element array.
        ' With no current row the insert form is loaded and the site is passed through
        ' Sede_Passaggio; otherwise the M_cofinanziatiReg form is loaded. The form is then reset
        ' and hidden.
        If CoFin Then
            N_transizione = Nr_Record.Text
            NumArr = 1
            ReDim ArrReg(0)
            ArrReg(0) = N_transizione
            Stringa = C_fornitore
            If IsNt(N_riga) Then
                Sede_Passaggio = Id_SedeGlobale
                LoadForm("I_cofinanziatiReg", True)
            Else
                LoadForm("M_cofinanziatiReg", True)

            End If
            Prepara_inserimento()

            N_riga = 0
            Id_Progetto = 0
            Me.Hide()
        Else
            ' Without co-financing, the form is cleared for the next entry and the grid selection
            ' is restored again after the reset.
            Prepara_inserimento()
            DcProgetto.Focus()
            DataGrid2.FirstDisplayedScrollingRowIndex = pos
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(pos).Selected = True
        End If
    End Sub
End Class
