' Rebuilds the SQL Server views that printed receipts and registration reports read from. It also
' recreates the empty StampaSal table in the temporary database. Each builder drops its view,
' assembles a new SELECT in the shared sql variable by string concatenation, and runs it, taking
' filters from its arguments and from shared values such as NomeContabilità. StampaCover chains
' the steps: it rebuilds StampaRegistrazione for one transaction number, refreshes that link and
' opens the Access report. Three methods recreate the same StampaRegistrazione view, so the last
' one called decides what a report shows. Their handlers resume at the next statement, so a failed
' step does not stop the rest.
Partial Module StampeBilanci1_14

    Public Sub CreaStampaBusta(ByRef NumeroAcquisto As Integer)

        ' With Resume Next in force, opening the view when it does not exist yet falls through to
        ' the next statements instead of stopping the method.
        On Error Resume Next
        ' NonEsiste stays True unless the existing view opens and returns at least one row, so an
        ' existing but empty view also counts as missing and later triggers RefreshLinks.
        NonEsiste = True
        Dim rc As New ADODB.Recordset
        With rc
            .Open("stamparicevutabusta", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not .EOF Then
                NonEsiste = False
            End If
            .Close()
        End With
        ' CREATE VIEW fails when the name is already taken, so the old definition is dropped
        ' first; on a first run the drop itself fails and execution continues.
        sql = "drop view StampaRicevutaBusta"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [StampaRicevutaBusta] as "
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " contatti.Indirizzo, "
        sql = sql & vbCrLf & " contatti.CAP, "
        sql = sql & vbCrLf & " contatti.Città, "
        sql = sql & vbCrLf & " contatti.StatoOProvincia, "
        sql = sql & vbCrLf & " stati.DescStato,"

        sql = sql & vbCrLf & " bustetesta.IdBusta, "
        sql = sql & vbCrLf & " progetti.TitoloBreve AS Progetto, "
        sql = sql & vbCrLf & " bustetesta.DataReport, "
        sql = sql & vbCrLf & " bustetesta.NumeroTransazione, "
        sql = sql & vbCrLf & " bustetesta.IdSede,"


        ' ImportoAcquisto adds the withholdings, net pay, donation and previous rounding, then
        ' subtracts the current rounding. Example: 100+5+90+10+5 withholdings, 800 net, 0
        ' donation, 0.3 previous, 0.5 current gives 1009.8. A NULL in any term makes the whole
        ' column NULL.
        sql = sql & vbCrLf & " (bustetesta.IrpefLorda+bustetesta.InailDipendente+bustetesta.InpsDipendente+bustetesta.AddRegionale+bustetesta.AddComunale   "
        sql = sql & "+bustetesta.NettoInBusta+bustetesta.Donazione+bustetesta.ArrPrecedente-bustetesta.ArrAttuale) as ImportoAcquisto, "
        ' IrpefNetta reuses the same withholding terms but adds oneri0 to oneri4 in place of net
        ' pay, donation and rounding.
        sql = sql & vbCrLf & " (bustetesta.IrpefLorda+bustetesta.InailDipendente+bustetesta.InpsDipendente+bustetesta.AddRegionale+bustetesta.AddComunale"
        sql = sql & "+bustetesta.oneri0+bustetesta.oneri1+bustetesta.oneri2+bustetesta.oneri3+bustetesta.oneri4) AS IrpefNetta, "

        ' SUM over no matching BustePagaIrpef rows yields NULL, which the CASE turns into 0. Rows
        ' (Dare 50, Avere 0) and (Dare 0, Avere 20) give 30.
        sql = sql & vbCrLf & " CASE WHEN (SELECT     SUM(ImportoDare - ImportoAvere) AS Expr1"
        sql = sql & vbCrLf & " From BustePagaIrpef"
        sql = sql & vbCrLf & " WHERE     (BustePagaIrpef.idbusta = bustetesta.idbusta)) IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoDare - ImportoAvere) AS Expr1"
        sql = sql & vbCrLf & " From BustePagaIrpef"
        sql = sql & vbCrLf & " WHERE      (BustePagaIrpef.idbusta = bustetesta.idbusta)) END as IrpefNetta1,"


        sql = sql & vbCrLf & " bustetesta.NettoInBusta, "


        sql = sql & vbCrLf & " valute.Descrizione AS CurrencyAcq,"

        sql = sql & vbCrLf & " valute_1.Descrizione AS CurrencyPaym, "
        sql = sql & vbCrLf & " BusteTestaPagamento.ImportoPrelievi, "
        sql = sql & vbCrLf & " BusteTestaPagamento.EuroPrelievi,"
        sql = sql & vbCrLf & " BusteTestaPagamento.Description AS descrizione, "
        sql = sql & vbCrLf & " BusteTestaPagamento.Ref_Nr AS NumeroRif,"
        sql = sql & vbCrLf & " BusteTestaPagamento.DataReport AS DataRendiconto, "
        sql = sql & vbCrLf & " BusteTestaPagamento.Datapagamento AS Datapagamento, "
        sql = sql & vbCrLf & " BusteTestaPagamento.idconto , "
        sql = sql & vbCrLf & " BusteTestaPagamento.NumeroTransazione AS NumeroRegPagamento, BusteTestaPagamento.idsede AS IdSedePagamento"
        sql = sql & vbCrLf & " FROM "
        ' Left joins keep a busta with no payment, currency or project, leaving those columns
        ' NULL. A busta with several BusteTestaPagamento rows appears once per payment row.
        sql = sql & vbCrLf & " bustetesta left JOIN"
        sql = sql & vbCrLf & " BusteTestaPagamento ON bustetesta.IdBusta = BusteTestaPagamento.IdBusta"
        sql = sql & vbCrLf & " left JOIN"
        sql = sql & vbCrLf & " valute ON bustetesta.IdValuta = valute.Id "
        sql = sql & vbCrLf & " left JOIN valute valute_1 ON BusteTestaPagamento.idValuta = valute_1.Id "
        sql = sql & vbCrLf & " left JOIN"
        sql = sql & vbCrLf & " progetti ON bustetesta.IdProgetto = progetti.ID "
        ' The inner join on contatti drops any busta whose IDContatto has no matching contact,
        ' while the state lookup below stays optional.
        sql = sql & vbCrLf & " INNER JOIN contatti ON contatti.IdContatto = bustetesta.IDContatto"
        sql = sql & vbCrLf & " LEFT OUTER JOIN"
        sql = sql & vbCrLf & " stati ON stati.IdStato = contatti.IdStato"

        ' The number is concatenated into the text as is. When IsNt(NumeroAcquisto) is True no
        ' WHERE is added and the view covers every busta.
        If IsNt(NumeroAcquisto) = False Then sql = sql & vbCrLf & " Where (bustetesta.Idbusta = " & NumeroAcquisto & " )"

        ' From here the errore_primo handler takes over; it also resumes at the next statement, so
        ' a failed CREATE still reaches the link refresh check.
        On Error GoTo errore_primo
        EseguiSqlComm(sql)

        ' Links are refreshed only when the view was not found with rows before the rebuild, so a
        ' view that already exists and has data is recreated without refreshing links.
        If NonEsiste = True Then
            RefreshLinks()
        End If


        Exit Sub
errore_primo:
        Resume Next


    End Sub

    ''' <summary>
    ''' NumeroAcquisto is ByRef and may be overwritten below, so the caller sees the id actually
    ''' used as the lower bound.
    ''' </summary>
    Public Sub CreaStampaRegistrazionePd(ByRef NumeroAcquisto As Double, ByRef NomeTabella As String)
        'stampa generale
        On Error Resume Next
        ' This handler replaces the Resume Next set just above, so errors jump to errore_primo,
        ' which resumes at the following statement.
        On Error GoTo errore_primo
        ' The ledger name defaults to Partitadoppia and is used both for the id lookup and for the
        ' counterpart subquery, while NomeTabella names the table the view selects from.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ' When IsNt(NumeroAcquisto) is True, the lower bound comes from the first row returned.
        ' Without an ORDER BY, which row that is depends on the server. An empty ledger yields 0.
        If IsNt(NumeroAcquisto) = True Then
            sql = "SELECT TOP 10 PERCENT * from " & NomeContabilità & ""
            With rrcd0
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If Not .EOF Then NumeroAcquisto = CDbl(.Fields("idtransazione").Value) Else NumeroAcquisto = 0
                .Close()
            End With
        End If
        sql = "drop view StampaRegistrazione"


        EseguiSqlComm(sql)


        ' Every selected column is prefixed with NomeTabella, so that table must have all these
        ' columns as well as idtransazione, idprogettorendiconto and NrPr.
        sql = " CREATE VIEW [StampaRegistrazione] AS ("
        sql = sql & vbCrLf & " SELECT     "
        sql = sql & NomeTabella & ".NumeroTransazione, "
        sql = sql & NomeTabella & ".idsede as idSede, "
        sql = sql & NomeTabella & ".DataTransazione, "
        sql = sql & NomeTabella & ".DataReport, "
        sql = sql & NomeTabella & ".idprogetto, "
        sql = sql & NomeTabella & ".idGruppo, "
        sql = sql & NomeTabella & ".numerofatturaacquisto, "
        sql = sql & NomeTabella & ".datafattura, "

        sql = sql & NomeTabella & ".Description as description, "


        sql = sql & vbCrLf & " conti.ContoReport,"

        ' idcontattocp looks in the ledger for another row with the same transaction number and
        ' branch but a different idtransazione and a non-zero contact. As a scalar subquery it
        ' must return at most one row, or reading the view raises an error.
        sql = sql & vbCrLf & " (select idcontatto from " & NomeContabilità & " as B where B.numerotransazione= " & NomeTabella & ".numerotransazione"


        sql = sql & vbCrLf & " and B.idsede= " & NomeTabella & ".idsede"


        sql = sql & vbCrLf & " and not B.idtransazione= " & NomeTabella & ".idtransazione"
        sql = sql & vbCrLf & " and not B.idcontatto= 0)"

        sql = sql & vbCrLf & " as idcontattocp, "


        sql = sql & vbCrLf & " conti.Descrizione, "

        sql = sql & vbCrLf & " valute.Descrizione AS Valuta,"
        ' Amount is deposits minus withdrawals in the row's currency, and AmountEuro is Dare minus
        ' Avere of the reporting amounts; withdrawals and Avere come out negative.
        sql = sql & NomeTabella & ".ImportoDepositi - " & NomeTabella & ".ImportoPrelievi AS Amount,"
        sql = sql & NomeTabella & ".DareRendiconto - " & NomeTabella & ".AvereRendiconto AS AmountEuro, "


        sql = sql & vbCrLf & " progetti.TitoloBreve,"
        sql = sql & vbCrLf & " contatti.NomeSocietà AS Fornitore"
        sql = sql & vbCrLf & ", " & NomeTabella & ".NrPr "
        sql = sql & vbCrLf & " From "
        ' Inner joins on conti and progetti drop rows without a matching account or reporting
        ' project. Currency and contact are left joins and may come back NULL.
        sql = sql & NomeTabella & " INNER JOIN"
        sql = sql & vbCrLf & " conti ON " & NomeTabella & ".IDConto = conti.IdConto "
        sql = sql & vbCrLf & " left JOIN"
        sql = sql & vbCrLf & " valute ON " & NomeTabella & ".IdValuta = valute.Id "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " progetti ON " & NomeTabella & ".idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " LEFT OUTER JOIN"
        sql = sql & vbCrLf & " contatti ON " & NomeTabella & ".IDContatto = contatti.IdContatto"
        sql = sql & vbCrLf & " Where ("
        ' The bound is strict. With 0 every row with a positive id is included, and the row whose
        ' id was picked above is itself left out.
        sql = sql & NomeTabella & ".idTransazione > " & NumeroAcquisto
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)
        ' Resume Next again, because dropping StampaSal fails when the temporary database does not
        ' have it yet.
        On Error Resume Next
        ' Apri_Temp comes before any use of cn_temp, which receives the drop and the create that
        ' follow.
        Apri_Temp()
        sql = "drop TABLE [StampaSal] "
        cn_temp.Execute(sql)
        ' StampaSal is recreated empty on every call, with ids counting from 1. Every amount
        ' column defaults to 0, so an insert need only supply the values it knows.
        sql = "CREATE TABLE [StampaSal] ("
        sql = sql & vbCrLf & " [idAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [idProgetto] int  NULL ,"
        sql = sql & vbCrLf & " [DataAvvio] smalldatetime NULL,"
        sql = sql & vbCrLf & " [DataClose] smalldatetime NULL,"
        sql = sql & vbCrLf & " [DataInizio] smalldatetime NULL,"
        sql = sql & vbCrLf & " [DataFine] smalldatetime NULL,"
        sql = sql & vbCrLf & " [idValuta] int NULL,"
        sql = sql & vbCrLf & " [DataImport] smalldatetime NULL,"
        sql = sql & vbCrLf & " [Sent] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [Ricevuto] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [SentNotEntered] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [Speso] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [FornitoriLoco] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [AltriDebiti] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [ExpLoco] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [FornitoriItalia] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [FornitoriDebiti] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [SpesoItalia] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [SpesoLoco] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [SpesoLocoCash] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [SpesoLocoDeb] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [SpesoLocoOther] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [OngLocoCash] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [OngFornitoriLoco] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [ForLocoDaHQ] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [SaldoRicevuti] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [RimborsiAOng] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [RimborsiRicevuti] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [LoanRec] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [LoanSent] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [BankBalance] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [SafeBalance] Decimal (18,2) NOT NULL  default 0,"
        ' The default 0 is converted by SQL Server to the base date 1900-01-01 for smalldatetime,
        ' so DataRendiconto is never NULL.
        sql = sql & vbCrLf & " [DataRendiconto] smalldatetime not NULL default 0,"
        sql = sql & vbCrLf & " [UltimoReport] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [s_budgetapproved] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [S_contabilità] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [S_contabilitàEl] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [PQuotaOng] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [PQuotaPartners] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [PForfait] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [QuotaOng] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [QuotaPartners] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [QuotaOng1] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [QuotaPartners1] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [Forfait] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [Forfait1] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [Introiti] Decimal (18,2) NOT NULL  default 0,"
        sql = sql & vbCrLf & " [DebitiSad] Decimal(18,2) not null default 0"
        sql = sql & vbCrLf & " )"
        ' The handler is re-armed so a failing CREATE TABLE jumps to errore_primo and then resumes
        ' at Exit Sub.
        On Error GoTo errore_primo
        cn_temp.Execute(sql)

        Exit Sub
errore_primo:
        Resume Next

    End Sub
    ''' <summary>
    ''' Exits quietly when IsNt reports no transaction number or no branch, leaving the view and the
    ''' report untouched.
    ''' </summary>
    Public Sub StampaCover()
        If IsNt(N_transizione) Then Exit Sub
        If IsNt(Sede_Passaggio) Then Exit Sub
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' The same number is passed as start and end, so the view holds just that transaction,
        ' limited to deposit rows of the given branch.
        CreaStampaSerieRegistrazionePd(N_transizione, N_transizione, False, Sede_Passaggio, 0, NomeContabilità)
        ' Both branches refresh the link first so the report reads the view just recreated.
        ' V_vellalor only chooses which report opens.
        If V_vellalor = True Then
            RefreshLinksTable("StampaRegistrazione")

            AccessReport(Percorso_db, "dbo_StampaRicevutaTabellaVellalor", 2)
        Else
            RefreshLinksTable("StampaRegistrazione")
            AccessReport(Percorso_db, "dbo_StampaRicevutaTabella", 2)
        End If

    End Sub
    ''' <summary>
    ''' The numbers and ids are concatenated into the view text, so they appear as Double values
    ''' formatted by VB string conversion.
    ''' </summary>
    Public Sub CreaStampaSerieRegistrazionePd(ByRef numerotransazione As Double, ByRef NumeroFine As Double, ByRef Sn As Boolean, ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef NomeTabella As String)
        On Error Resume Next
        On Error GoTo errore_primo
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        sql = "drop view StampaRegistrazione"

        EseguiSqlComm(sql)
        ' The column list and joins read the Partitadoppia table directly and include
        ' idTransazione, Ref_nr and IsoValuta, which the other StampaRegistrazione builder does
        ' not select.
        sql = " CREATE VIEW [StampaRegistrazione] AS ("
        sql = sql & vbCrLf & " SELECT     "
        sql = sql & vbCrLf & " partitadoppia.idTransazione "
        sql = sql & vbCrLf & ", partitadoppia.NumeroTransazione "
        sql = sql & vbCrLf & ", partitadoppia.idsede as idSede"
        sql = sql & vbCrLf & ", partitadoppia.DataTransazione"
        sql = sql & vbCrLf & ", partitadoppia.DataReport"
        sql = sql & vbCrLf & ", partitadoppia.idprogetto"
        sql = sql & vbCrLf & ", partitadoppia.Ref_nr"
        sql = sql & vbCrLf & ", partitadoppia.idGruppo"
        sql = sql & vbCrLf & ", partitadoppia.numerofatturaacquisto"
        sql = sql & vbCrLf & ", partitadoppia.datafattura"
        sql = sql & vbCrLf & ", partitadoppia.Description as description"
        sql = sql & vbCrLf & ", conti.ContoReport"
        sql = sql & vbCrLf & ", conti.Descrizione"
        sql = sql & vbCrLf & ", valute.Descrizione AS Valuta"
        sql = sql & vbCrLf & ", partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi AS Amount"
        sql = sql & vbCrLf & ", partitadoppia.DareRendiconto - partitadoppia.AvereRendiconto AS AmountEuro"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", contatti.NomeSocietà AS Fornitore"
        sql = sql & vbCrLf & ", partitadoppia.IsoValuta "
        sql = sql & vbCrLf & ", partitadoppia.NrPr "

        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & "  Partitadoppia "
        sql = sql & vbCrLf & " INNER JOIN conti ON Partitadoppia.IDConto = conti.IdConto "

        sql = sql & vbCrLf & " left JOIN valute ON Partitadoppia.IdValuta = valute.Id "
        sql = sql & vbCrLf & " INNER JOIN progetti ON Partitadoppia.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " LEFT OUTER JOIN contatti ON Partitadoppia.IDContatto = contatti.IdContatto"
        sql = sql & vbCrLf & " Where "
        ' With only a start number the filter becomes NumeroTransazione > start-1, so start 120
        ' gives "> 119", which includes 120 and everything after it. With both numbers BETWEEN
        ' keeps both ends, so 120 and 125 select six numbers.
        If IsNt(numerotransazione) = False And IsNt(NumeroFine) Then
            sql = sql & vbCrLf & "(NumeroTransazione > " & numerotransazione - 1 & " )"
        Else
            If IsNt(numerotransazione) = False And IsNt(NumeroFine) = False Then
                sql = sql & vbCrLf & " (NumeroTransazione between " & numerotransazione & " and " & NumeroFine & " )"
            End If
        End If
        ' Branch and project conditions are appended with AND only when IsNt reports a value; the
        ' project filter uses idprogettorendiconto, the same column joined to progetti.
        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (partitadoppia.idsede = " & C_Sede & " )"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto & " )"
        End If
        ' Sn True keeps only deposit rows on accounts with idmastro 4, or idmastro 3 whose
        ' idgruppi starts with B. Otherwise any row with deposits above zero is kept.
        If Sn = True Then
            sql = sql & vbCrLf & " AND (( Importodepositi >0)"
            sql = sql & vbCrLf & " and ((conti.idmastro= 4) OR  ((conti.IdMastro = 3) AND (conti.idgruppi LIKE 'B%'))))"
        Else
            sql = sql & vbCrLf & " AND ("
            sql = sql & "  Importodepositi >0)"
        End If
        ' Closes the parenthesis opened right after AS in the CREATE VIEW header.
        sql = sql & vbCrLf & " )"

        EseguiSqlComm(sql)
        Exit Sub
errore_primo:
        Resume Next

    End Sub
    Public Sub CreaStampaSerieRegistrazionePdData(ByRef numerotransazione As Double, ByRef NumeroFine As Double, ByRef Sn As Boolean, ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef C_Conto As Double, Optional DataInizio As String = "", Optional DataFine As String = "")
        On Error Resume Next
        On Error GoTo errore_primo
        ' The shared ledger name is forced to Partitadoppia, replacing whatever value earlier code
        ' had put there for later callers.
        NomeContabilità = "Partitadoppia"
        sql = "drop view StampaRegistrazione"

        EseguiSqlComm(sql)

        sql = " CREATE VIEW [StampaRegistrazione] AS ("
        sql = sql & vbCrLf & " SELECT     "
        sql = sql & vbCrLf & " partitadoppia.idTransazione "
        sql = sql & vbCrLf & ", partitadoppia.NumeroTransazione "
        sql = sql & vbCrLf & ", partitadoppia.idsede as idSede"
        sql = sql & vbCrLf & ", partitadoppia.DataTransazione"
        sql = sql & vbCrLf & ", partitadoppia.DataReport"
        sql = sql & vbCrLf & ", partitadoppia.idprogetto"
        sql = sql & vbCrLf & ", partitadoppia.Ref_nr"
        sql = sql & vbCrLf & ", partitadoppia.idGruppo"
        sql = sql & vbCrLf & ", partitadoppia.numerofatturaacquisto"
        sql = sql & vbCrLf & ", partitadoppia.datafattura"
        sql = sql & vbCrLf & ", partitadoppia.Description as description"
        sql = sql & vbCrLf & ", conti.ContoReport"
        sql = sql & vbCrLf & ", conti.Descrizione"
        sql = sql & vbCrLf & ", valute.Descrizione AS Valuta"
        sql = sql & vbCrLf & ", partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi AS Amount"
        sql = sql & vbCrLf & ", partitadoppia.DareRendiconto - partitadoppia.AvereRendiconto AS AmountEuro"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", contatti.NomeSocietà AS Fornitore"
        sql = sql & vbCrLf & ", partitadoppia.IsoValuta "
        sql = sql & vbCrLf & ", partitadoppia.NrPr "


        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & "  Partitadoppia "
        sql = sql & vbCrLf & " INNER JOIN conti ON Partitadoppia.IDConto = conti.IdConto "

        sql = sql & vbCrLf & " left JOIN valute ON Partitadoppia.IdValuta = valute.Id "
        sql = sql & vbCrLf & " INNER JOIN progetti ON Partitadoppia.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " LEFT OUTER JOIN contatti ON Partitadoppia.IDContatto = contatti.IdContatto"
        sql = sql & vbCrLf & " Where "

        ' The number rules match CreaStampaSerieRegistrazionePd. A date range applies only when no
        ' start number is given and DataInizio is set, and both date strings must convert with
        ' CDate.
        If IsNt(numerotransazione) = False And IsNt(NumeroFine) Then
            sql = sql & vbCrLf & "(NumeroTransazione > " & numerotransazione - 1 & " )"
        Else
            If IsNt(numerotransazione) = False And IsNt(NumeroFine) = False Then
                sql = sql & vbCrLf & " (NumeroTransazione between " & numerotransazione & " and " & NumeroFine & " )"
            Else
                If IsNt(numerotransazione) And IsNt(DataInizio) = False Then
                    sql = sql & vbCrLf & " (DataReport between " & StringaData(CDate(DataInizio)) & " and " & StringaData(CDate(DataFine)) & " )"
                Else
                    ' The always-true condition gives the AND clauses below something to follow
                    ' when neither numbers nor dates narrow the selection.
                    sql = sql & vbCrLf & " (1 = 1)"
                End If
            End If
        End If
        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (partitadoppia.idsede = " & C_Sede & " )"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto & " )"
        End If
        If Sn = True Then
            sql = sql & vbCrLf & " AND (( Importodepositi >0)"
            sql = sql & vbCrLf & " and ((conti.idmastro= 4) OR  ((conti.IdMastro = 3) AND (conti.idgruppi LIKE 'B%'))))"
        Else
            sql = sql & vbCrLf & " AND ("
            sql = sql & "  Importodepositi >0)"
        End If
        sql = sql & vbCrLf & " ) "

        ' This builder runs the CREATE through cn.Execute directly rather than EseguiSqlComm,
        ' which the drop above still uses.
        cn.Execute(sql)

        Exit Sub
errore_primo:
        Resume Next

    End Sub
End Module
