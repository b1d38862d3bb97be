' Prepares the envelope payment work table for this workstation and then opens the
' BusteRegistrazionePagamenti form. The Command1 click handler first checks the user's rights,
' then rebuilds a table whose name ends with NomePc, so each machine has its own copy. It then
' refreshes AccontiPagamenti in BusteTesta, copies every envelope whose remaining balance is above
' zero into the table, and computes the balances. Finally it flips the sign of the gross amount on
' credit rows. Any error after setup jumps to the hell label, which restores the cursor and closes
' rrcd1.
Partial Friend Class Avvio_contabilita
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
#End Region

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' The user needs AB_Personale and AB_Progetta, plus at least one of AB_Inserisci or
        ' AB_EmettiPagamenti; if any check fails, nothing in the database is touched.
        If Not AB_Personale Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If Not AB_Progetta Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        ' Not binds tighter than And, so this is (Not AB_Inserisci) And (Not AB_EmettiPagamenti):
        ' the user is refused only when both rights are missing.
        If Not AB_Inserisci And Not AB_EmettiPagamenti Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        ' The wait cursor is reset to Default on both the normal exit and the error exit.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' DROP fails when the table does not exist yet, as on a machine's first run, and that
        ' error must not stop the rebuild.
        On Error Resume Next
        sql = "DROP TABLE tmpStampaBuste" & NomePc
        cn.Execute(sql)
        ' From here on, errors go to hell so that a failed CREATE or query is reported to the
        ' user.
        On Error GoTo hell
        sql = "CREATE TABLE tmpStampaBuste" & NomePc & " ("
        sql = sql & vbNewLine & "[IDContatto] int NULL,"
        sql = sql & vbNewLine & "[Debito_Credito] nvarchar (7) NULL,"
        sql = sql & vbNewLine & "[DataBusta] smalldatetime NULL,"
        sql = sql & vbNewLine & "[Datareport] smalldatetime NULL,"
        sql = sql & vbNewLine & "[DataPagamento] smalldatetime NULL,"
        sql = sql & vbNewLine & "[IdValuta] int NULL,"
        sql = sql & vbNewLine & "[NumeroTransazione] int NULL,"
        sql = sql & vbNewLine & "[IdSede] int NULL,"
        sql = sql & vbNewLine & "[SaldoBusta] Decimal (18,2) NULL ,"
        sql = sql & vbNewLine & "[SaldoBustaEuro] Decimal (18,2) NULL ,"
        sql = sql & vbNewLine & "[BusteTesta_IdBusta] int NULL,"
        sql = sql & vbNewLine & "[IdBusta] int NULL,"
        sql = sql & vbNewLine & "[ImportoLordo] Decimal (18,2) NULL ,"
        sql = sql & vbNewLine & "[PagamentoSiNo] bit NOT NULL,"
        sql = sql & vbNewLine & "[IdProgetto] int NULL,"
        sql = sql & vbNewLine & "[Debito_CreditoConguaglio] nvarchar (7) NULL,"
        ' An identity column, so the INSERT below leaves it out.
        sql = sql & vbNewLine & "[idAutonumber] int NOT NULL identity(1,1),"
        ' colonne di tmpStampaBuste
        sql = sql & vbNewLine & "[IdSedelocale] int NULL,"
        ' IdSedelocale and Tasso are not in the INSERT below, so they stay NULL in this method.
        sql = sql & vbNewLine & "[IdSedeAmm] int NULL,"
        ' colonne di tmpStampaBuste
        sql = sql & vbNewLine & "[Tasso] decimal(18,6) NULL"
        sql = sql & vbNewLine & ")"
        EseguiSqlComm(sql)
        EseguiSqlComm("delete from tmpStampaBuste" & NomePc)

        ' CREATE VIEW raises an error when the view already exists. That error is ignored here, so
        ' the updates still run.
        On Error Resume Next
        sql = "Create view importolordobustedettaglio as (" &
        "SELECT " &
        "BusteDettaglio.IdBusta, " &
        "Sum(BusteDettaglio.EuroDepositi) AS ImportoLordo, " &
        "BusteDettaglio.IdProgetto" & vbNewLine &
        " From BusteDettaglio" & vbNewLine &
        " GROUP BY BusteDettaglio.IdBusta, BusteDettaglio.IdProgetto)"
        EseguiSqlComm(sql)
        On Error GoTo hell
        ' Only envelopes dated after Id_DataBilancio are recalculated. For IdValuta 1001 the
        ' payments are summed from EuroPrelievi; the next statement uses ImportoPrelievi for
        ' IdValuta above 1001.
        sql = "Update BusteTesta Set  AccontiPagamenti = " &
        vbNewLine & "(Select Sum(EuroPrelievi) from BusteTestaPagamento where BusteTestaPagamento.IdBusta= bustetesta.IdBusta )" &
        vbNewLine & " Where IdValuta = 1001 " &
        vbNewLine & "and DataBusta> " & StringaData(Id_DataBilancio)
        cn.Execute(sql)

        sql = "Update BusteTesta Set  AccontiPagamenti = " &
        vbNewLine & "(Select Sum(ImportoPrelievi) from BusteTestaPagamento where BusteTestaPagamento.IdBusta= bustetesta.IdBusta )" &
        vbNewLine & " Where IdValuta > 1001" &
        vbNewLine & "and DataBusta> " & StringaData(Id_DataBilancio)
        cn.Execute(sql)

        ' Sum over no payment rows gives NULL. Without this step nettoinbusta minus NULL would be
        ' NULL, and the HAVING filter below would drop the envelope. This step runs on every row,
        ' whatever its date.
        sql = "Update BusteTesta Set  AccontiPagamenti = 0  " &
         "Where AccontiPagamenti Is NULL "
        cn.Execute(sql)


        On Error GoTo hell
        ' The LEFT JOIN keeps envelopes that have no detail rows; for those, ImportoLordo and the
        ' detail IdBusta are NULL.
        sql = "INSERT INTO "
        sql = sql & " tmpStampaBuste" & NomePc
        sql = sql & vbNewLine & "  ( "
        sql = sql & vbNewLine & "  IDContatto, "
        sql = sql & vbNewLine & "  Debito_Credito, "
        sql = sql & vbNewLine & "  Debito_CreditoConguaglio, "
        sql = sql & vbNewLine & "  DataBusta, "
        sql = sql & vbNewLine & "  DataReport, "
        sql = sql & vbNewLine & "  DataPagamento, "
        sql = sql & vbNewLine & "  IdValuta, "
        sql = sql & vbNewLine & "  NumeroTransazione, "
        sql = sql & vbNewLine & "  IdSede, "
        sql = sql & vbNewLine & "  SaldoBusta, "
        sql = sql & vbNewLine & "  SaldoBustaEuro, "
        sql = sql & vbNewLine & "  BusteTesta_IdBusta, "
        sql = sql & vbNewLine & "  IdBusta, "
        sql = sql & vbNewLine & "  IdSedeAmm, "
        sql = sql & vbNewLine & "  ImportoLordo, "
        sql = sql & vbNewLine & "  IdProgetto"
        sql = sql & vbNewLine & "  , PagamentoSiNo "
        sql = sql & vbNewLine & "  )"
        sql = sql & vbNewLine & "  Select "
        sql = sql & vbNewLine & "  BusteTesta.IDContatto, "
        sql = sql & vbNewLine & "  BusteTesta.Debito_Credito, "
        sql = sql & vbNewLine & "  Debito_CreditoConguaglio,"
        sql = sql & vbNewLine & "  BusteTesta.DataBusta, "
        sql = sql & vbNewLine & "  BusteTesta.DataReport, "
        sql = sql & vbNewLine & "  BusteTesta.DataPagamento, "
        sql = sql & vbNewLine & "  BusteTesta.IdValuta, "
        sql = sql & vbNewLine & "  BusteTesta.NumeroTransazione, "
        sql = sql & vbNewLine & "  BusteTesta.IdSede, "

        ' Example: nettoinbusta 500 and AccontiPagamenti 200 give SaldoBusta 300, so the row is
        ' kept. With AccontiPagamenti 500 the result is 0 and HAVING excludes the envelope.
        sql = sql & vbNewLine & "  (BusteTesta.nettoinbusta-BusteTesta.AccontiPagamenti) As SaldoBusta,"
        ' SaldoBustaEuro starts at 0 and is filled by the two UPDATEs that follow.
        sql = sql & vbNewLine & "  0,"
        sql = sql & vbNewLine & "  BusteTesta.IdBusta As BusteTesta_IdBusta, "
        sql = sql & vbNewLine & "  bustedettaglio.IdBusta , "
        sql = sql & vbNewLine & "  BusteTesta.IdSedeAmm, "
        sql = sql & vbNewLine & "  Sum(BusteDettaglio.EuroDepositi) As ImportoLordo, "
        ' The trailing 0 fills PagamentoSiNo, which is declared NOT NULL.
        sql = sql & vbNewLine & "  BusteTesta.IdProgetto, 0"
        sql = sql & vbNewLine & "  FROM BusteTesta "
        sql = sql & vbNewLine & "  left JOIN BusteDettaglio "
        sql = sql & vbNewLine & "  On  BusteTesta.IdBusta = BusteDettaglio.IdBusta"
        sql = sql & vbNewLine & "  GROUP BY  "
        sql = sql & vbNewLine & "  BusteTesta.IDContatto, "
        sql = sql & vbNewLine & "  BusteTesta.Debito_Credito, "

        sql = sql & vbNewLine & "  Debito_CreditoConguaglio,"
        sql = sql & vbNewLine & "  BusteTesta.DataBusta, "
        sql = sql & vbNewLine & "  BusteTesta.DataPagamento, "
        sql = sql & vbNewLine & "  BusteTesta.DataReport, "
        sql = sql & vbNewLine & "  BusteTesta.IdValuta, "
        sql = sql & vbNewLine & "  BusteTesta.IdSedeAmm, "
        sql = sql & vbNewLine & "  BusteTesta.NumeroTransazione, "
        sql = sql & vbNewLine & "  BusteTesta.IdSede, "
        ' Every non-aggregated select expression must also appear in GROUP BY, including this
        ' computed balance.
        sql = sql & vbNewLine & "  (BusteTesta.nettoinbusta-BusteTesta.AccontiPagamenti) ,"
        sql = sql & vbNewLine & "  BusteTesta.IdBusta , "
        sql = sql & vbNewLine & "  BusteDettaglio.IdBusta , "


        sql = sql & vbNewLine & "  BusteTesta.IdProgetto"
        sql = sql & vbNewLine & "  having "
        sql = sql & vbNewLine & " ("
        sql = sql & vbNewLine & "  BusteTesta.nettoinbusta-"
        sql = sql & vbNewLine & "  BusteTesta.Accontipagamenti)"
        sql = sql & vbNewLine & "  >0  "
        EseguiSqlComm(sql)

        ' SALDO 
        sql = "UPDATE tmpStampaBuste" & NomePc & " Set SaldoBustaEuro = "
        ' First pass: SaldoBustaEuro is set to the envelope's full nettoinbusta.
        sql = sql & vbNewLine & " (Select  "
        sql = sql & vbNewLine & " BT.nettoinbusta  As Saldo"
        sql = sql & vbNewLine & " FROM  bustetesta BT "
        sql = sql & vbNewLine & " WHERE Bt.IdBusta =tmpStampaBuste" & NomePc & ".BusteTesta_IdBusta)"
        EseguiSqlComm(sql)
        ' Second pass: the sum of EuroPrelievi is subtracted, in every currency. The WHERE clause
        ' skips envelopes with no payments, so their balance is not turned into NULL. Example:
        ' netto 500 with payments 120 and 80 gives 300, and with no payments it stays 500.
        sql = "UPDATE tmpStampaBuste" & NomePc & " Set SaldoBustaEuro =  SaldoBustaEuro-"
        sql = sql & vbNewLine & " (Select  "
        sql = sql & vbNewLine & " Sum(EuroPrelievi)  As Saldo"
        sql = sql & vbNewLine & " FROM  BusteTestaPagamento BT "
        sql = sql & vbNewLine & " WHERE Bt.IdBusta =tmpStampaBuste" & NomePc & ".BusteTesta_IdBusta)"
        sql = sql & vbNewLine & " WHERE NOT (Select  "
        sql = sql & vbNewLine & " Sum(EuroPrelievi)  As Saldo"
        sql = sql & vbNewLine & " FROM  BusteTestaPagamento BT "
        sql = sql & vbNewLine & " WHERE Bt.IdBusta =tmpStampaBuste" & NomePc & ".BusteTesta_IdBusta) IS NULL"
        EseguiSqlComm(sql)

        '---togliere segno importi lordi per i versamenti
        sql = "Select * from tmpStampaBuste" & NomePc & " where Debito_Credito =  'Credito'"
        ' A keyset cursor with pessimistic locking lets each row be edited in place.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rrcd1.EOF
            ' For Credito rows the gross amount is negated, so 250 becomes -250. NULL amounts,
            ' which come from envelopes without details, are left unchanged.
            If Not IsDBNull(rrcd1.Fields("ImportoLordo").Value) Then rrcd1.Fields("ImportoLordo").Value = rrcd1.Fields("ImportoLordo").Value * (-1)
            Cn_rrcd1Update(rrcd1)
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        ' The table must be fully built before the next form opens, which is why the form is
        ' loaded only after all the statements above.
        TreatForms.LoadForm("BusteRegistrazionePagamenti", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' Without this exit, execution would fall through into the error block.
        Exit Sub
hell:
        Me.Cursor = System.Windows.Forms.Cursors.Default
        MsgBox(Err.Description)
        ' The recordset is closed if an error left it open, so a later click can open rrcd1 again.
        If rrcd1.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd1.Close()

    End Sub
End Class
