' Each button handler checks the user's permission flags, shows a "not authorized" message and
' stops at the first one that is False, and otherwise opens another screen by name through
' LoadForm and hides this menu. Some handlers first reset shared globals such as Id_Progetto,
' Id_Transferhq or Id_sede to 0, so those values are 0 when the next screen loads. Command10 does
' real work before it navigates. It removes orphaned payment headers, repairs the advance totals,
' rebuilds this workstation's tmpStampaPercipienti table of open balances and flips the sign of
' credit amounts before opening the payment screen. Command33 resets the globals and closes the
' menu.
Imports ADODB

Partial Friend Class Avvio_contabilita
	Inherits System.Windows.Forms.Form

    Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
        ' Three gates: AB_Personale and AB_Progetta are both required, and after them at least one
        ' of AB_Inserisci or AB_EmettiPagamenti.
        If AB_Personale = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Inserisci = False And AB_EmettiPagamenti = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        ' The wait cursor stays on through the whole SQL sequence and is restored either after the
        ' payment screen opens or in the L0 handler.
        Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' The cleanup delete runs with errors ignored, so a failure here does not stop the rest of
        ' the preparation.
        On Error Resume Next

        ' Removes payment header rows that have no partitadoppia row with the same transaction
        ' number and the same sede. Such a payment has lost its accounting entry and should no
        ' longer count as an advance.
        sql = " DELETE FROM PercipientiTestaPagamento"
        sql = sql & vbCrLf & " WHERE not exists (Select numerotransazione from partitadoppia "
        sql = sql & vbCrLf & " where partitadoppia.numerotransazione = percipientitestapagamento.numerotransazione"
        sql = sql & vbCrLf & " and partitadoppia.idsede = percipientitestapagamento.idsede"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)

        ' From here every failing statement jumps to L0, which reports the error and stops the
        ' preparation.
        On Error GoTo L0

        ' Null advances are set to 0 first because nettoinPercipienti minus a NULL gives NULL in
        ' SQL. The HAVING test further down would then drop that header from the list.
        sql = "update percipientitesta set AccontiPagamenti = 0 where AccontiPagamenti is null"
        EseguiSqlComm(sql)
        ' A header with no payment rows left, for example after the delete above removed its only
        ' payment, gets its advances reset to 0. Example: net 1000 with advances 400 and no
        ' surviving payments becomes advances 0, so its balance shows as 1000 again.
        sql = " update percipientitesta set AccontiPagamenti = 0"
        sql = sql & vbCrLf & " WHERE not exists (Select idpercipienti from PercipientiTestaPagamento "
        sql = sql & vbCrLf & " where percipientitesta.idpercipienti = percipientitestapagamento.idpercipienti"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)


        ' The table name carries NomePc, so each workstation builds its own list. On the first run
        ' the drop fails, the error is ignored, and the create still runs.
        On Error Resume Next
        sql = "drop TABLE [tmpStampaPercipienti" & NomePc & "] "
        EseguiSqlComm(sql)
        ' PagamentoSiNo and Debito_CreditoConguaglio are not filled from the headers;
        ' PagamentoSiNo starts at its default 0. idAutonumber numbers the rows in insert order.
        sql = "CREATE TABLE [tmpStampaPercipienti" & NomePc & "] ("
        sql = sql & vbCrLf & " [IDContatto] int NULL,"
        sql = sql & vbCrLf & " [Debito_Credito] nvarchar (7) NULL,"
        sql = sql & vbCrLf & " [DataPercipienti] smalldatetime NULL,"
        sql = sql & vbCrLf & " [Datareport] smalldatetime NULL,"
        sql = sql & vbCrLf & " [DataFattura] smalldatetime NULL,"
        sql = sql & vbCrLf & " [NumeroFattura] nvarchar (15) NULL,"
        sql = sql & vbCrLf & " [DataPagamento] smalldatetime NULL,"
        sql = sql & vbCrLf & " [IdValuta] int NULL,"
        sql = sql & vbCrLf & " [NumeroTransazione] int NULL,"
        sql = sql & vbCrLf & " [SaldoPercipienti] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [PercipientiTesta_IdPercipienti] int NULL,"
        sql = sql & vbCrLf & " [IdPercipienti] int NULL,"
        sql = sql & vbCrLf & " [ImportoLordo] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [ImportoIrpef]  decimal(18,2)  NULL,"
        sql = sql & vbCrLf & " [PagamentoSiNo] bit NOT NULL default 0,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [Debito_CreditoConguaglio] nvarchar (7) NULL,"
        sql = sql & vbCrLf & " [idAutonumber] int NOT NULL identity(1,1)"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)
        On Error GoTo L0

        ' Runs under GoTo L0, so the table must exist by now. The delete also empties it when the
        ' drop above failed but the table was already there.
        EseguiSqlComm("delete from tmpStampaPercipienti" & NomePc)

        ' Builds one row per payee header whose balance, net minus advances, is above zero.
        ' Example: net 500 with advances 200 gives SaldoPercipienti 300 and the row is kept, while
        ' advances of 500 give 0 and the header is left out.
        sql = "INSERT INTO "
        sql = sql & " tmpStampaPercipienti" & NomePc
        sql = sql & vbCrLf & "  ( "
        sql = sql & vbCrLf & "  IDContatto, "
        sql = sql & vbCrLf & "  Debito_Credito, "
        sql = sql & vbCrLf & "  Debito_CreditoConguaglio, "
        sql = sql & vbCrLf & "  DataPercipienti, "
        sql = sql & vbCrLf & "  DataReport, "
        sql = sql & vbCrLf & "  DataFattura, "
        sql = sql & vbCrLf & "  Numerofattura, "
        sql = sql & vbCrLf & "  DataPagamento, "
        sql = sql & vbCrLf & "  IdValuta, "
        sql = sql & vbCrLf & "  NumeroTransazione, "
        sql = sql & vbCrLf & "  SaldoPercipienti, "
        sql = sql & vbCrLf & "  PercipientiTesta_idPercipienti, "
        sql = sql & vbCrLf & "  idPercipienti, "
        sql = sql & vbCrLf & "  ImportoLordo, "
        sql = sql & vbCrLf & "  ImportoIrpef, "
        sql = sql & vbCrLf & "  IdProgetto "
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  SELECT "

        sql = sql & vbCrLf & "  PercipientiTesta.IDContatto, "
        sql = sql & vbCrLf & "  PercipientiTesta.Debito_Credito, "
        ' Debito_CreditoConguaglio is written as an empty string rather than left NULL.
        sql = sql & vbCrLf & "  '',"
        sql = sql & vbCrLf & "  PercipientiTesta.DataPercipienti, "
        sql = sql & vbCrLf & "  PercipientiTesta.DataReport, "
        sql = sql & vbCrLf & "  PercipientiTesta.DataFattura, "
        sql = sql & vbCrLf & "  PercipientiTesta.Numerofattura, "
        sql = sql & vbCrLf & "  PercipientiTesta.DataPagamento, "
        sql = sql & vbCrLf & "  PercipientiTesta.IdValuta, "
        sql = sql & vbCrLf & "  PercipientiTesta.NumeroTransazione, "
        sql = sql & vbCrLf & "  (PercipientiTesta.nettoinPercipienti-PercipientiTesta.AccontiPagamenti) AS SaldoPercipienti,"
        sql = sql & vbCrLf & "  PercipientiTesta.idPercipienti AS PercipientiTesta_idPercipienti, "
        sql = sql & vbCrLf & "  PercipientiDettaglio.idPercipienti, "
        sql = sql & vbCrLf & "  sum(PercipientiDettaglio.ImportoLordo), "
        sql = sql & vbCrLf & "  sum(percipientiIrpef.ImportoIrpef), "
        sql = sql & vbCrLf & "  PercipientiTesta.IdProgetto"
        sql = sql & vbCrLf & "  FROM PercipientiTesta "
        ' The detail and IRPEF tables are totalled per idPercipienti inside the subqueries, so
        ' each header joins at most one row from each. The outer sum() then only carries that
        ' single total through and does not multiply rows. A header with no detail rows gets NULL
        ' for ImportoLordo and for the detail idPercipienti.
        sql = sql & vbCrLf & "  left JOIN (select idPercipienti, sum(eurodepositi-europrelievi) AS ImportoLordo from PercipientiDettaglio group by idPercipienti) PercipientiDettaglio "
        sql = sql & vbCrLf & "  ON  PercipientiTesta.idPercipienti = PercipientiDettaglio.idPercipienti"
        ' ImportoIrpef is ImportoAvere minus importodare, summed per payee. Example: rows with
        ' 120/0 and 0/20 give 100.
        sql = sql & vbCrLf & "  left JOIN (select idPercipienti, sum(ImportoAvere-importodare) AS ImportoIrpef from Percipientiirpef group by idPercipienti) Percipientiirpef "
        sql = sql & vbCrLf & "  ON  PercipientiTesta.idPercipienti = Percipientiirpef.idPercipienti"

        sql = sql & vbCrLf & "  GROUP BY  "
        sql = sql & vbCrLf & "  PercipientiTesta.IDContatto, "
        sql = sql & vbCrLf & "  PercipientiTesta.Debito_Credito, "
        sql = sql & vbCrLf & "  Debito_CreditoConguaglio,"
        sql = sql & vbCrLf & "  PercipientiTesta.DataPercipienti, "
        sql = sql & vbCrLf & "  PercipientiTesta.DataPagamento, "
        sql = sql & vbCrLf & "  PercipientiTesta.DataReport, "
        sql = sql & vbCrLf & "  PercipientiTesta.DataFattura, "
        sql = sql & vbCrLf & "  PercipientiTesta.Numerofattura, "
        sql = sql & vbCrLf & "  PercipientiTesta.IdValuta, "
        sql = sql & vbCrLf & "  PercipientiTesta.NumeroTransazione, "
        sql = sql & vbCrLf & "  (PercipientiTesta.nettoinPercipienti-PercipientiTesta.AccontiPagamenti) ,"
        sql = sql & vbCrLf & "  PercipientiTesta.idPercipienti , "
        sql = sql & vbCrLf & "  PercipientiDettaglio.idPercipienti, "
        sql = sql & vbCrLf & "  PercipientiTesta.IdProgetto"
        ' HAVING filters on the same net-minus-advances expression listed in GROUP BY, so zero and
        ' negative balances never reach the temporary table.
        sql = sql & vbCrLf & "  having "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  PercipientiTesta.nettoinpercipienti-"
        sql = sql & vbCrLf & "  PercipientiTesta.Accontipagamenti)"
        sql = sql & vbCrLf & "  >0  "

        EseguiSqlComm(sql)

        ' Only the Credito rows are reopened, with a keyset cursor and pessimistic lock, so each
        ' row can be edited in place.
        sql = "select * from tmpStampaPercipienti" & NomePc & " where Debito_Credito = 'Credito'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' No credit rows means there is nothing to adjust, and the loop is skipped.
        If rrcd1.EOF Then
        Else
            rrcd1.MoveFirst()
            Do While Not rrcd1.EOF
                ' A credit's gross amount is stored negated, e.g. 250 becomes -250, while NULL
                ' amounts stay NULL. SaldoPercipienti is not changed here.
                If Not IsDBNull(rrcd1.Fields("ImportoLordo").Value) Then rrcd1.Fields("ImportoLordo").Value = rrcd1.Fields("ImportoLordo").Value * -1


                ' Each edited row is handed to Cn_rrcd1Update before the cursor moves to the next
                ' record.
                Cn_rrcd1Update(rrcd1)
                rrcd1.MoveNext()
            Loop
        End If

        ' The recordset is closed before navigation so rrcd1 is free the next time this
        ' preparation runs.
        rrcd1.Close()

        ' The payment screen is opened only after the temporary table is complete.
        LoadForm("PercipientiPagamenti", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default

        Exit Sub
' The error is shown and the preparation stops without opening the payment screen.
L0:

        ' The menu stays visible, and rrcd1 is closed only if the error happened while it was
        ' open, so a retry can open it again.
        MsgBox(Err.Description)
        If rrcd1.State = ObjectStateEnum.adStateOpen Then rrcd1.Close()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
        ' Needs AB_Personale and AB_Progetta; AB_Inserisci is not checked here.
        If AB_Personale = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.AppStarting

        LoadForm("Avvio_NoteDebitoDonatori", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Command12_Click()
        ' Only AB_Inserisci is required; Id_Progetto is then set to 0 before TransferhqToHq loads.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Id_Progetto = 0
        LoadForm("TransferhqToHq", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command14_Click()
        ' Same pattern as Command12: the insert permission is checked and Id_Progetto is zeroed
        ' before TransfersHQCambiaValutaIE opens.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Id_Progetto = 0
        LoadForm("TransfersHQCambiaValutaIE", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command15_Click()
        ' After the insert check, three shared values, project, transaction number and
        ' Sede_Passaggio, are set to 0 before GestioneAcquisti opens. The cursor is not changed in
        ' this handler.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        LoadForm("GestioneAcquisti", True)
        Me.Hide()

    End Sub
    Private Sub Command16_Click()

        ' Both AB_Inserisci and AB_Progetta must be True before I_Prelievo opens.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        Cursor = System.Windows.Forms.Cursors.AppStarting
        LoadForm("I_Prelievo", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command17_Click()
        ' Needs AB_Inserisci and AB_Progetta before opening IncassoDonorPrivato.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.AppStarting
        LoadForm("IncassoDonorPrivato", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click ' Note debito

        ' Only the insert permission is checked here. Command3 opens the same Avvio_NoteDebito
        ' screen with no check and also zeroes Id_Progetto.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        LoadForm("Avvio_NoteDebito", True)
        Me.Hide()
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        ' CreaTemp runs before RipartizioneSpese is loaded, so whatever it prepares is in place
        ' when that screen starts.
        CreaTemp()
        LoadForm("RipartizioneSpese", True)
        Me.Hide()
    End Sub
    Private Sub Command23_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Needs AB_Inserisci and AB_Progetta; this handler opens the Dare side, and Command6 opens
        ' the matching Avvio side.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        Cursor = System.Windows.Forms.Cursors.AppStarting
        LoadForm("S_Partita_doppia_Dare", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub Command24_Click()
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Id_Transferhq is set to 0 before e_Transferhq loads.
        Id_Transferhq = 0
        LoadForm("e_Transferhq", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    Private Sub Command25_Click()
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Id_Transferhq, Id_Progetto and Id_sede are all set to 0 before Transferhq_IE opens.
        Id_Transferhq = 0
        Id_Progetto = 0
        Id_sede = 0
        LoadForm("Transferhq_IE", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    Private Sub Command26_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command26.Click

        ' Opens CorrezioneAcquistiPagamenti without checking any permission flag.
        LoadForm("CorrezioneAcquistiPagamenti", True)
        Me.Hide()
    End Sub


    Private Sub Command28_Click()
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        ' Needs AB_Inserisci; Id_Progetto is set to 0 before TransfersALocoCorrezione opens.
        Id_Progetto = 0
        LoadForm("TransfersALocoCorrezione", True)
        Me.Hide()
    End Sub
    Private Sub Command29_Click()

        ' No permission flag is checked before TransferhqIncassoDonor opens.
        LoadForm("TransferhqIncassoDonor", True)
        Me.Hide()
    End Sub
    Private Sub Command3_Click()
        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' No permission check here. The cursor is restored before the menu is hidden, the reverse
        ' of the order used in the other handlers.
        Id_Progetto = 0

        LoadForm("Avvio_NoteDebito", True)
        Cursor = System.Windows.Forms.Cursors.Default
        Me.Hide()
    End Sub

    Private Sub Command31_Click()
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        ' Needs AB_Inserisci; Id_Progetto is set to 0 before TransfersLoanHq opens.
        Id_Progetto = 0
        LoadForm("TransfersLoanHq", True)
        Me.Hide()
    End Sub

    Private Sub Command32_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command32.Click
        ' Opens ChiusuraPatrimonialiC with no permission check.
        LoadForm("ChiusuraPatrimonialiC", True)
        Me.Hide()
    End Sub
    Private Sub Command33_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command33.Click

        ' Errors are ignored, so Me.Close still runs even if one of the date functions fails.
        On Error Resume Next
        Id_Progetto = 0
        F_sede = 0
        ' The balance date and financial-year date are reloaded from F_DataBilancio and
        ' F_DataEsercizio, and project and sede are set to 0, before the menu closes.
        Id_DataBilancio = F_DataBilancio()
        Id_DataEsercizio = F_DataEsercizio()
        Me.Close()

    End Sub
    Private Sub Command34_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command34.Click
        ' Needs AB_Inserisci before ChiusuraTrasfFondi opens.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        LoadForm("ChiusuraTrasfFondi", True)
        Me.Hide()

    End Sub
    Private Sub Command35_Click()

        ' Opens TransferhqLocoIncassoDonor with no permission check.
        LoadForm("TransferhqLocoIncassoDonor", True)
        Me.Hide()
    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click 'Pagamento buste paga

        ' All three flags, AB_Personale, AB_Progetta and AB_Inserisci, are required for the
        ' payslip payment correction screen.
        If AB_Personale = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        LoadForm("CorrezioneBustePagaPagamenti", True)
        Me.Hide()

    End Sub
    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        ' Needs AB_Inserisci and AB_Progetta before the currency entry screen opens.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        Cursor = System.Windows.Forms.Cursors.AppStarting
        LoadForm("i_partita_doppia_ConValuta", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command50_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command50.Click
        ' Commands 50, 51 and 52 open their closing screens with no permission check.
        LoadForm("ChiusuraDiffCambi", True)
        Me.Hide()

    End Sub
    Private Sub Command51_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command51.Click
        LoadForm("ChiusuraPatrimonialiCAuto", True)
        Me.Hide()
    End Sub
    Private Sub Command52_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command52.Click
        LoadForm("ChiusuraPatrimonialiSedeAuto", True)
        Me.Hide()
    End Sub
    Private Sub Command53_Click()


        ' Requires AB_Personale, AB_Progetta and AB_Inserisci before Correzione_Percipenti opens.
        If AB_Personale = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        LoadForm("Correzione_Percipenti", True)
        Me.Hide()
    End Sub

    Private Sub Command54_Click()

    End Sub

    Private Sub Command55_Click()
        ' The same three flags are checked, in a different order, before PercipientiInserimento
        ' opens under a wait cursor.
        If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Personale = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        LoadForm("PercipientiInserimento", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    Private Sub Command56_Click()

    End Sub

    Private Sub Command57_Click()
        ' Needs AB_Personale, AB_Inserisci and AB_Progetta before correzione_busteLoco opens.
        If AB_Personale = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        LoadForm("correzione_busteLoco", True)
        Me.Hide()
    End Sub

    Private Sub Command58_Click()
        ' Same three permissions as Command57. The wait cursor is set between the second and third
        ' check.
        If AB_Personale = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        If AB_Progetta = False Then

            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        LoadForm("GestioneBustePagaLoco", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Needs AB_Inserisci and AB_Progetta; this opens the Avere side, and Command23 opens the
        ' Dare side.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        Cursor = System.Windows.Forms.Cursors.AppStarting
        LoadForm("S_Partita_doppia_Avere", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Command60_Click()
    End Sub

    Private Sub Command61_Click()
        ' Requires AB_Personale, AB_Progetta and AB_Inserisci before correzione_buste opens.
        If AB_Personale = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        LoadForm("correzione_buste", True)
        Me.Hide()
    End Sub

End Class
