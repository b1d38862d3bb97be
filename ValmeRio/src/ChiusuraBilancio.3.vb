' Drives a closing of the books up to the date typed in DataDefinitiva. It prints Access reports,
' opens related forms and runs the closing steps. On load it creates a temporary chiusura table
' through the temp connection. Button15 runs Calcola_Chiusure and then CaricaAperture, and
' Button17 finalizes the closing and drops chiusura. The action buttons are turned off on entering
' the date box and turned back on only after Formatta_data sets Cancel on Enter or Tab. The
' handlers share the recordsets rrcd0 and rrcd1 and the connections cn and cn_temp, so Close_rrcd
' and Apri_SCTemp are called before a recordset or the temp connection is reused.
Partial Friend Class ChiusuraBilancio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the named report against the database in Percorso_db, passing 2 through to
    ''' AccessReport; the cursor shows AppStarting only while the call runs.
    ''' </summary>
    Private Sub Command12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command12.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "BilancioChiusuraPogettoRendiconto1", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Button16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button16.Click

        ' Answering No leaves before anything is opened or disabled.
        If MsgBox(S_SalvoPn, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        ' From here every failure is skipped, so the form is always re-enabled and the cursor
        ' restored even if Aggiorna_Lgg_Risultato fails.
        On Error Resume Next
        Me.Cursor = Cursors.AppStarting
        ' Disabling the form keeps the user from starting another step while this one runs.
        Me.Enabled = False
        Apri_SCTemp()

        Aggiorna_Lgg_Risultato()
        Close_rrcd()

        Me.Enabled = True
        Me.Cursor = Cursors.Default


    End Sub
    Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command14.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' The form is loaded before its DataChiusura box is written, so the closing date reaches
        ' the loaded instance.
        TreatForms.LoadForm("ChiusuraProgettiiBilancio", True)
        ChiusuraProgettiiBilancio.DataChiusura.Text = DataDefinitiva.Text
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command15.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "BilancioDiApertura", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command16.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "BilancioDiAperturaNV", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command17_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command17.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "UtileEsercizio", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "BilancioDiAperturaTotali", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' This handler has no Handles clause, and unlike the other buttons it loads its form with
    ''' False and leaves the cursor unchanged.
    ''' </summary>
    Private Sub Command19_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        TreatForms.LoadForm("VisualizzaBilancioChiusura", False)
        Me.Hide()
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "BilancioChiusuraPogettoRendiconto", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "BilancioDiChiusura", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Button14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button14.Click

        ' Both surplus accounts must resolve before anything is dropped or written.
        If IsNt(F_ContoAvanzoEsercizioE) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If
        If IsNt(F_ContoAvanzoEsercizioP) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If

        ' Releases the shared recordsets and opens the temp connection, so that rrcd0 and rrcd1
        ' can be opened below.
        Close_rrcd()
        Apri_SCTemp()
        On Error Resume Next

        ' Under Resume Next a failed drop, for example when the table does not exist yet, is
        ' ignored.
        EseguiSqlCommTmp("drop table Utile")

        ' Utile is rebuilt on each run, so it holds only the rows written by this run;
        ' idautonumber numbers them from 1.
        sql = "CREATE TABLE [Utile] ("
        sql = sql & vbCrLf & "[IDConto] int NULL,"
        sql = sql & vbCrLf & "[IdProgetto] int NULL,"
        sql = sql & vbCrLf & "[DataTransazione] smalldatetime NULL,"
        sql = sql & vbCrLf & "[IDC_Partita] int NULL,"
        sql = sql & vbCrLf & "[Importo] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Euro] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[DValuta] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[IdValuta] int NULL,"
        sql = sql & vbCrLf & "[IdProgettoRendiconto] int NULL,"
        sql = sql & vbCrLf & "[idsedecompetenza] int NULL,"
        sql = sql & vbCrLf & "idautonumber int not null identity(1,1)"
        sql = sql & vbCrLf & ")"
        EseguiSqlCommTmp(sql)

        ' This aggregate query returns a single row. Example: entries with deposits of 500 and
        ' withdrawals of 200, plus deposits of 100 and withdrawals of 0, give sumeurodepositi 400.
        ' Only entries between the period start and the final date whose group has idmacro 2 or 3
        ' are counted.
        TblInput = "SELECT  "
        TblInput = TblInput & " SUM(partitadoppia.eurodepositi-partitadoppia.europrelievi) as sumeurodepositi "
        TblInput = TblInput & ", SUM(partitadoppia.DValuta-partitadoppia.AValuta) as sumDValuta "
        TblInput = TblInput & " FROM "
        TblInput = TblInput & " partitadoppia "
        TblInput = TblInput & " inner JOIN gruppicoge ON partitadoppia.Idgruppo =  gruppicoge.IDgruppo"
        TblInput = TblInput & " WHERE DataTransazione between "
        TblInput = TblInput & StringaData(CDate(DataInizioPeriodo.Text))
        TblInput = TblInput & " and "
        TblInput = TblInput & StringaData(CDate(DataDefinitiva.Text))
        TblInput = TblInput & " and  gruppicoge.idmacro between 2 and 3 "

        ' The source query runs on the main connection, while the target Utile table is opened
        ' through the temp connection.
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd1.Open("Utile", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then Exit Sub
        ' Moving to the last record makes RecordCount reliable. With one aggregate row and a
        ' Maximum of 100, Passi2 is 100 and the bar fills in one step.
        rrcd0.MoveLast()
        Passo_attuale2 = 0
        Passi2 = ProgressBar1.Maximum / rrcd0.RecordCount

        rrcd0.MoveFirst()
        Do While Not rrcd0.EOF


            rrcd1.AddNew()
            ' From here a failed field write shows its message at L0 and resumes at the next
            ' statement, so the loop continues.
            On Error GoTo L0
            ' Each written row uses the P surplus account as IDC_Partita and the E account as
            ' idconto, with sede 1 and the final date as the transaction date.
            rrcd1.Fields("IDC_Partita").Value = F_ContoAvanzoEsercizioP()
            rrcd1.Fields("idconto").Value = F_ContoAvanzoEsercizioE()
            rrcd1.Fields("IdSedeCompetenza").Value = 1
            rrcd1.Fields("Euro").Value = rrcd0.Fields("SumEuroDepositi").Value
            rrcd1.Fields("DValuta").Value = rrcd0.Fields("sumDValuta").Value
            rrcd1.Fields("dataTransazione").Value = CDate(DataDefinitiva.Text)

            rrcd1.Update()

            ' Clamping keeps Value from going past Maximum, since the ProgressBar rejects values
            ' above its range.
            If ProgressBar1.Value + Passi2 < ProgressBar1.Maximum Then
                ProgressBar1.Value = ProgressBar1.Value + Passi2
            Else
                ProgressBar1.Value = ProgressBar1.Maximum
            End If

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd1.Close()

        Close_rrcd()

        MsgBox("Done !")
        Exit Sub

' Resume Next returns to the statement after the failing one, so a bad field does not abort the
' remaining rows.
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub Button15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button15.Click

        ' Any account from the base table that does not resolve stops the closing before the form
        ' is disabled or data changes.
        If IsNt(F_ContoAvanzoEsercizioE) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If
        If IsNt(F_ContoAvanzoEsercizioP) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If
        If IsNt(Id_contoApertura) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If
        If IsNt(F_ContoAvanzoEsercizioE) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If
        If IsNt(F_ContoAvanzoEsercizioP) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If
        If IsNt(Id_contoChiusuraE) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If
        If IsNt(Id_contoChiusuraP) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If
        If IsNt(Id_contoApertura) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If


        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Enabled = False

        ' Errors in either step are ignored. The closings are computed before the openings are
        ' loaded, and the form is re-enabled afterwards in every case.
        On Error Resume Next

        Calcola_Chiusure()
        CaricaAperture()

        Close_rrcd()

        Me.Enabled = True
        ' Both progress bars are hidden once the run ends.
        ProgressBar1.Visible = False
        ProgressBar2.Visible = False
        Me.Cursor = System.Windows.Forms.Cursors.Default


    End Sub
    Private Sub Button17_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button17.Click

        ' Confirmation is asked before anything is touched; No leaves with the form unchanged.
        If MsgBox(S_SalvoPn, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Enabled = False

        Close_rrcd()
        Apri_SCTemp()

        On Error Resume Next


        ' If the UPDATE fails, control jumps to L0, which skips straight to resetting the progress
        ' display.
        On Error GoTo L0

        TblInput = "UPDATE "
        TblInput = TblInput & " chiusura "
        ' Only rows with chiudere = 0 get the opening account and its linked macro from
        ' Conto_Collegato.
        TblInput = TblInput & " SET IDC_Partita_Apertura = " & Id_contoApertura()

        TblInput = TblInput & ", idMacro1 = " & Conto_Collegato(Id_contoApertura())
        TblInput = TblInput & " where chiudere = 0 "
        EseguiSqlCommTmp(TblInput)
L0:
        PassiText2.Text = ""
        PassiText1.Text = ""
        ProgressBar1.Value = 0
        ProgressBar2.Value = 0
        ' Opening chiusura checks that it has rows. An empty table shows S_NoRcd and re-enables
        ' the form, and a failed open goes to L2.
        TblInput = "chiusura"
        On Error GoTo L2
L1:
        rrcd0.Open(TblInput, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            MsgBox(S_NoRcd)
            rrcd0.Close()
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        Else
            rrcd0.Close()
        End If

        On Error Resume Next
        ' This runs only after the check on chiusura above, so entries are not marked definito
        ' when chiusura is empty or cannot be opened.
        TblInput = "UPDATE "
        TblInput = TblInput & " partitadoppia "
        TblInput = TblInput & " SET definito = 1"
        ' DateSerial rolls over, so day 31 of month 12 becomes day 1 of month 1 of the next year.
        ' ADATA4 is always the day after the final date.
        Dim ADATA4 As Date = DateSerial(Year(CDate(DataDefinitiva.Text)), Month(CDate(DataDefinitiva.Text)), Day(CDate(DataDefinitiva.Text)) + 1)
        ' Using a strict less-than against the next day includes entries on the final date
        ' whatever their time part. The date is written as year-month-day for CONVERT style 102.
        TblInput = TblInput & " WHERE (DataTransazione < CONVERT(DATETIME,  '" & Year(ADATA4) & "-" & Month(ADATA4) & "-" & Day(ADATA4) & "',102))"
        ' This runs through EseguiSqlComm rather than the Tmp variant, because partitadoppia is
        ' reached through the main connection, as in Button14.
        EseguiSqlComm(TblInput)

        ' The counters are reset before each of the two posting steps, Aggiorna_Lgg and
        ' Aggiorna_Lgg_Oneri.
        NrInizio = 0
        NrFine = 0
        ' A failed closing entry is shown at L2 and ends the closing.
        On Error GoTo L2
        Aggiorna_Lgg()
        ' From here errors are skipped again, so a failure in Aggiorna_Lgg_Oneri does not stop the
        ' rest of the closing.
        On Error Resume Next
        ' The shared recordsets are freed and the temp connection reopened between the two posting
        ' steps.
        Close_rrcd()
        Apri_SCTemp()
        NrInizio = 0
        NrFine = 0
        Aggiorna_Lgg_Oneri()

        On Error Resume Next

        ' The progetti row with this fixed id gets both date fields set to the final date. If the
        ' row is absent, nothing is written.
        sql = "select * from progetti where id = 10000001"
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            Dim A_DATE2 As Date
            ' Rebuilding the date from its year, month and day keeps only the date part.
            A_DATE2 = DateSerial(Year(CDate(DataDefinitiva.Text)), Month(CDate(DataDefinitiva.Text)), Day(CDate(DataDefinitiva.Text)))
            rrcd1.Fields("idDataBilancio").Value = A_DATE2
            rrcd1.Fields("Iddate").Value = A_DATE2
            rrcd1.Update()
        End If
        rrcd1.Close()



        ' chiusura is dropped at the end, and the next Load of this form creates it again.
        Apri_SCTemp()
        TblInput = "DROP TABLE chiusura"
        cn_temp.Execute(TblInput)
        Close_rrcd()
        If V_vellalor Then
            ' The UPDATE has no WHERE clause, so DateReportLocked is set on every progetti row,
            ' and only when V_vellalor is true.
            sql = "UPDATE  progetti SET   DateReportLocked =" & StringaData(DataDefinitiva.Text)
            cn.Execute(sql)
        End If

        Me.Enabled = True
        ProgressBar1.Visible = False
        ProgressBar2.Visible = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
' L2 is reached when chiusura cannot be opened or Aggiorna_Lgg fails. It shows the error and
' re-enables the form, but leaves the progress bars as they were.
L2:
        MsgBox(Err.Description)
        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub DataDefinitiva_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataDefinitiva.Enter
        ' Entering the date box turns off the steps that depend on the date until a date is
        ' confirmed again with Enter or Tab.
        Command1.Enabled = True
        Command14.Enabled = False
        Button14.Enabled = False
        Button15.Enabled = False
        Button17.Enabled = False
        Button16.Enabled = False

        ProgressBar1.Visible = False
        ProgressBar2.Visible = False
        ' Selecting the whole text lets the next keystroke replace the old date.
        With DataDefinitiva
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub
    Private Sub DataDefinitiva_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataDefinitiva.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Cancel As Boolean
        ' Enter (13) or Tab (9) runs Formatta_data. If Cancel comes back False, focus stays on the
        ' date. If it comes back True, the action buttons are enabled and focus moves to
        ' Command14.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Formatta_data(DataDefinitiva.Text, Cancel)
            If Not Cancel Then
                DataDefinitiva.Focus()
            Else
                Command14.Enabled = True
                Button14.Enabled = True

                Command3.Enabled = True
                Button15.Enabled = True
                Button17.Enabled = True
                Button16.Enabled = True

                Command14.Focus()
            End If
        End If
        ' KeyAscii is never changed here, so the key passes through; Handled is set only for a
        ' zero code.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub ChiusuraBilancio_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Every step of Load ignores errors, so the form opens even if translation or table
        ' creation fails.
        On Error Resume Next
        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormChiusuraBilancio()
        ' The start of the period comes from F_DataEsercizio and later bounds the profit query in
        ' Button14.
        DataInizioPeriodo.Text = F_DataEsercizio()


        ' If chiusura already exists, the CREATE fails silently and its existing rows are kept.
        sql = "CREATE TABLE [chiusura]("
        sql = sql & vbCrLf & " [IDConto] [int] NULL,"
        sql = sql & vbCrLf & " [IdContatto] [int] NULL,"
        sql = sql & vbCrLf & " [IdProgetto] [int] NULL,"
        sql = sql & vbCrLf & " [DataTransazione] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [Chiudere] [bit] NOT NULL CONSTRAINT [DF__chiusura__Chiude__33408412]  DEFAULT ('0'),"
        sql = sql & vbCrLf & " [IDC_Partita] [int] NULL,"
        sql = sql & vbCrLf & " [IDC_Partita_Apertura] [int] NULL,"
        sql = sql & vbCrLf & " [IdChiave] [nvarchar](50) COLLATE Latin1_General_CI_AS NULL,"
        sql = sql & vbCrLf & " [IdTipoConto] [int] NULL,"
        sql = sql & vbCrLf & " [Importo] [Decimal] (18,2)  NULL,"
        sql = sql & vbCrLf & " [Euro] [Decimal] (18,2)  NULL,"
        sql = sql & vbCrLf & " [IdValuta] [int] NULL,"
        sql = sql & vbCrLf & " [ImportoCash] [Decimal] (18,2)  NULL,"
        sql = sql & vbCrLf & " [EuroCash] [Decimal] (18,2)  NULL,"
        sql = sql & vbCrLf & " [idMacro] [int] NULL,"
        sql = sql & vbCrLf & " [idMacro1] [int] NULL,"
        sql = sql & vbCrLf & " [IdProgettoRendiconto] [int] NULL,"
        sql = sql & vbCrLf & " [BudgetItem] [nvarchar](20) COLLATE Latin1_General_CI_AS NULL,"
        sql = sql & vbCrLf & " [TipoConto] [int] NULL,"
        sql = sql & vbCrLf & " [BADGE] [nvarchar](20) NULL,"
        sql = sql & vbCrLf & " [idsedecompetenza] [int] NULL,"
        sql = sql & vbCrLf & " [idautonumber] [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & " ) "


        EseguiSqlCommTmp(sql)
        ' Adding BADGE covers an existing chiusura table that lacks the column. On a just-created
        ' table the ALTER fails and the error is ignored.
        sql = "ALTER TABLE [chiusura] ADD"
        sql = sql & vbCrLf & " [BADGE] [nvarchar](20) NULL"

        EseguiSqlCommTmp(sql)
        rrcd20.Close()
        Close_rrcd()
        DataDefinitiva.Focus()


    End Sub
    Private Sub ChiusuraBilancio_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        DataDefinitiva.Focus()
    End Sub
    Private Sub ChiusuraBilancio_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


        ' The shared recordsets are closed before Back_Form runs.
        Close_rrcd()

        Back_Form()
    End Sub
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        ' An empty selection is ignored; otherwise the combo is hidden and the form text is
        ' translated again.
        If ComboLingua.Text = "" Then Exit Sub
        ComboLingua.Visible = False

        TraduciFormChiusuraBilancio()

    End Sub
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua
            ' The list is refilled with the three language codes each time the combo gets focus,
            ' then preselected with F_Lingua("").
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With
        With ComboLingua
            .Text = F_Lingua("")
        End With
        With ComboLingua
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With


    End Sub
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab with a non-empty code has the same effect as choosing an item from the
        ' list.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text = "" Then Exit Sub
            ComboLingua.Visible = False
            TraduciFormChiusuraBilancio()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' This is a second, empty handler for Command14.Click; the work is done by Command14_Click.
    ''' </summary>
    Private Sub Command14_Click1(sender As Object, e As EventArgs) Handles Command14.Click

    End Sub
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        ' Opens SitgenChiusure with True and hides this form.
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        TreatForms.LoadForm("SitgenChiusure", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Opens SitgenChiusureBil with True and hides this form.
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        TreatForms.LoadForm("SitgenChiusureBil", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
End Class
