' Builds or refreshes one summary row per project in the StampaSal table, with one numeric column
' for each financial figure. CaricaFin makes sure the table and its extra columns exist, inserts
' the project's row if it is absent and zeroes every figure. It then fills each column from an
' aggregate over the accounting table named by NomeContabilità, views suffixed with NomePc,
' PROGETTI, ContiForfait and the given budget table. It reads shared state it does not set: the
' connection cn, the sql buffer and flags such as S_Unione, DataRep and N_revisione. Raw sums come
' first, then a NULL-to-zero sweep, then shares and balances derived from stored columns.
Partial Module FunzioniBudget

    ''' <summary>
    ''' C_Progetto is the project id matched against StampaSal.idprogetto and against the accounting
    ''' lines' idprogettorendiconto. C_Valuta is stored as idValuta and chooses the budget
    ''' conversion branch. DataInizio and DataFine bound the period, while DataAvvio and DataClose
    ''' are only stored. NomeBudget names the table the budget sums read from. Every argument is
    ''' spliced into SQL text directly, so each must render as text the server can parse at that
    ''' spot. The routine returns nothing; its result is the state of the project's StampaSal row.
    ''' </summary>
    Public Sub CaricaFin(ByVal C_Progetto As Double, ByVal C_Valuta As Double, ByVal DataInizio As Date, ByVal DataFine As Date, ByVal DataAvvio As Date, ByVal DataClose As Date, ByVal NomeBudget As String)

        ' With Resume Next active during validation, a runtime error inside any IsNt or IsDate
        ' check does not abort the call; execution continues with the following statement.
        On Error Resume Next

        ' The period end and start are mandatory: the call returns early, writing nothing, when
        ' IsNt reports true for either of them or IsDate rejects it.
        If IsNt(DataFine) = True Then Exit Sub

        If IsDate(DataFine) = False Then Exit Sub

        If IsNt(DataInizio) = True Then Exit Sub

        If IsDate(DataInizio) = False Then Exit Sub

        ' Unlike the period bounds, the two stored dates are optional. When IsNt reports true,
        ' DataAvvio falls back to DataInizio and DataClose to DataFine, so the row always receives
        ' four date values.
        If IsNt(DataAvvio) = True Then DataAvvio = DataInizio

        If IsNt(DataClose) = True Then DataClose = DataFine

        ' Both ids are required, because every statement below filters on C_Progetto and C_Valuta
        ' is stored and picks the budget branch. When IsNt reports true for either, the call ends
        ' before touching the database.
        If IsNt(C_Progetto) = True Then Exit Sub

        If IsNt(C_Valuta) = True Then Exit Sub


        ' The CREATE TABLE text lists every column the routine writes. When StampaSal already
        ' exists the statement fails and the errore handler skips it, so repeated calls leave
        ' existing rows in place. Columns are nullable two-place decimals, except the identity
        ' key, the project and currency ids, and the smalldatetime date columns.
        sql = "CREATE TABLE [StampaSal] ("
        ' idAutonumber is the only non-nullable column and is generated by the server. The routine
        ' never reads or writes it; rows are always located by idProgetto instead.
        sql += vbCrLf & "  [idAutonumber] int NOT NULL identity(1,1),"
        sql += vbCrLf & "  [idProgetto] int  NULL ,"
        sql += vbCrLf & "  [DataAvvio] smalldatetime NULL,"
        sql += vbCrLf & "  [DataClose] smalldatetime NULL,"
        sql += vbCrLf & "  [DataInizio] smalldatetime NULL,"
        sql += vbCrLf & "  [DataFine] smalldatetime NULL,"
        sql += vbCrLf & "  [idValuta] int NULL,"
        sql += vbCrLf & "  [DataImport] smalldatetime NULL,"
        sql += vbCrLf & "  [Sent] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [Ricevuto] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [SentNotEntered] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [Speso] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [FornitoriLoco] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [AltriDebitiF] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [ExpLoco] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [FornitoriItalia] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [FornitoriDebiti] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [AltriDebiti] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [SpesoItalia] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [SpesoLoco] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [SpesoLocoCash] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [SpesoLocoDeb] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [SpesoLocoOther] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [OngLocoCash] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [OngFornitoriLoco] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [ForLocoDaHQ] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [SaldoRicevuti] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [RimborsiAOng] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [RimborsiRicevuti] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [LoanRec] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [LoanSent] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [Compensazioni] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [AtDisposal] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [SaldoDisponibile] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [BankBalance] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [SafeBalance] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [SaldoCash] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [DataRendiconto] smalldatetime NULL,"
        sql += vbCrLf & "  [UltimoReport] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [s_budgetapproved] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [BudgetForfait] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [S_contabilità] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [S_contabilitàEl] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [PQuotaOng] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [PQuotaPartners] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [PForfait] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [QuotaOng] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [QuotaPartners] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [QuotaOng1] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [QuotaPartners1] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [Forfait] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [Forfait1] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [Introiti] Decimal (18,2) NULL ,"
        sql += vbCrLf & "  [DebitiSad] Decimal(18,2) NULL"
        sql += vbCrLf & "  )"

        ' From here on, any runtime or database error jumps to errore, whose Resume Next continues
        ' at the statement after the failing one. The routine therefore never reports errors to
        ' its caller. A failed step simply leaves its column at whatever value it held before.
        On Error GoTo errore
        cn.Execute(sql)

        ' These ALTER TABLE statements add columns that an existing StampaSal might lack, since
        ' CREATE TABLE is skipped when the table is already there. Each runs separately, so when a
        ' column already exists and its ADD fails, the handler skips only that statement and the
        ' others still run.
        cn.Execute("ALTER TABLE StampaSal ADD [SaldoCash] Decimal (18,2) NULL  ")
        cn.Execute("ALTER TABLE StampaSal ADD [BudgetForfait] Decimal (18,2) NULL  ")
        cn.Execute("ALTER TABLE StampaSal ADD [AtDisposal] Decimal (18,2) NULL  ")
        cn.Execute("ALTER TABLE StampaSal ADD [SaldoDisponibile] Decimal (18,2) NULL  ")
        cn.Execute("ALTER TABLE StampaSal ADD [Compensazioni] Decimal (18,2) NULL  ")
        cn.Execute("ALTER TABLE StampaSal ADD [AltriDebitiF] Decimal (18,2) NULL  ")
        On Error GoTo errore

        ' The INSERT is guarded by IF NOT EXISTS on idprogetto, so this routine creates at most
        ' one row per project however often it runs. Every UPDATE below targets rows by
        ' idprogetto, so if several rows for a project were present they would all be changed
        ' alike.
        sql = "if not exists (select idprogetto from stampasal where idprogetto = " & C_Progetto & " ) "
        sql += vbCrLf & " INSERT INTO StampaSal"
        sql += vbCrLf & "            ([idProgetto]"
        sql += vbCrLf & "            ,[DataAvvio]"
        sql += vbCrLf & "            ,[DataClose]"
        sql += vbCrLf & "            ,[DataInizio]"
        sql += vbCrLf & "            ,[DataFine]"
        sql += vbCrLf & "            ,[idValuta]"
        sql += vbCrLf & "            ,[DataImport]"
        sql += vbCrLf & "            ,[Sent]"
        sql += vbCrLf & "            ,[Ricevuto]"
        sql += vbCrLf & "            ,[SentNotEntered]"
        sql += vbCrLf & "            ,[Speso]"
        sql += vbCrLf & "            ,[FornitoriLoco]"
        sql += vbCrLf & "            ,[AltriDebiti]"
        sql += vbCrLf & "            ,[ExpLoco]"
        sql += vbCrLf & "            ,[FornitoriItalia]"
        sql += vbCrLf & "            ,[FornitoriDebiti]"
        sql += vbCrLf & "            ,[SpesoItalia]"
        sql += vbCrLf & "            ,[SpesoLoco]"
        sql += vbCrLf & "            ,[SpesoLocoCash]"
        sql += vbCrLf & "            ,[SpesoLocoDeb]"
        sql += vbCrLf & "            ,[SpesoLocoOther]"
        sql += vbCrLf & "            ,[OngLocoCash]"
        sql += vbCrLf & "            ,[OngFornitoriLoco]"
        sql += vbCrLf & "            ,[ForLocoDaHQ]"
        sql += vbCrLf & "            ,[SaldoRicevuti]"
        sql += vbCrLf & "            ,[RimborsiAOng]"
        sql += vbCrLf & "            ,[RimborsiRicevuti]"
        sql += vbCrLf & "            ,[LoanRec]"
        sql += vbCrLf & "            ,[LoanSent]"
        sql += vbCrLf & "            ,[BankBalance]"
        sql += vbCrLf & "            ,[SafeBalance]"
        sql += vbCrLf & "            ,[DataRendiconto]"
        sql += vbCrLf & "            ,[UltimoReport]"
        sql += vbCrLf & "            ,[s_budgetapproved]"
        sql += vbCrLf & "            ,[S_contabilità]"
        sql += vbCrLf & "            ,[S_contabilitàEl]"
        sql += vbCrLf & "            ,[PQuotaOng]"
        sql += vbCrLf & "            ,[PQuotaPartners]"
        sql += vbCrLf & "            ,[PForfait]"
        sql += vbCrLf & "            ,[QuotaOng]"
        sql += vbCrLf & "            ,[QuotaPartners]"
        sql += vbCrLf & "            ,[QuotaOng1]"
        sql += vbCrLf & "            ,[QuotaPartners1]"
        sql += vbCrLf & "            ,[Forfait]"
        sql += vbCrLf & "            ,[Forfait1]"
        sql += vbCrLf & "            ,[Introiti]"
        sql += vbCrLf & "            ,[DebitiSad]"
        sql += vbCrLf & "            ,[Compensazioni]"
        sql += vbCrLf & "            ,[AltriDebitiF])"
        sql += vbCrLf & " VALUES ("
        ' VALUES are positional against the column list above: the project id, the four dates
        ' quoted as text, then the currency id. The date literals come from VB's implicit
        ' Date-to-String conversion, so their format follows the running process's culture and
        ' must be one the server accepts.
        sql += vbCrLf & C_Progetto
        sql += vbCrLf & " , '" & DataAvvio & "'"
        sql += vbCrLf & " , '" & DataClose & "'"
        sql += vbCrLf & " , '" & DataInizio & "'"
        sql += vbCrLf & " , '" & DataFine & "'"
        sql += vbCrLf & " , " & C_Valuta
        ' This empty string literal fills DataImport, the seventh listed column, rather than a 0.
        sql += vbCrLf & " ,''"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        ' This empty string literal lands on DataRendiconto. Of the 42 value slots after
        ' DataImport, 24 zeros fill Sent through SafeBalance, this literal fills slot 25, and 17
        ' zeros fill UltimoReport through AltriDebitiF. Adding or reordering a column means
        ' shifting these counts. SaldoCash, BudgetForfait, AtDisposal and SaldoDisponibile are not
        ' in the list, so they start as NULL until the resets below.
        sql += vbCrLf & " ,''"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        sql += vbCrLf & " ,0"
        ' These last three zeros fill DebitiSad, Compensazioni and AltriDebitiF, which closes the
        ' 42 slots.
        sql += vbCrLf & " ,0,0,0)"
        cn.Execute(sql)

        ' Every figure is reset to 0 before recalculation. A project whose row already existed
        ' then keeps no totals from an earlier run when a later query finds nothing to sum. The
        ' guarded updates further down write only when their sum is non-NULL, so they depend on
        ' this zero baseline.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & "            Sent=0"
        sql += vbCrLf & "            ,Ricevuto=0"
        sql += vbCrLf & "            ,SentNotEntered=0"
        sql += vbCrLf & "            ,Speso=0"
        sql += vbCrLf & "            ,FornitoriLoco=0"
        sql += vbCrLf & "            ,AltriDebiti=0"
        sql += vbCrLf & "            ,ExpLoco=0"
        sql += vbCrLf & "            ,FornitoriItalia=0"
        sql += vbCrLf & "            ,FornitoriDebiti=0"
        sql += vbCrLf & "            ,SpesoItalia=0"
        sql += vbCrLf & "            ,SpesoLoco=0"
        sql += vbCrLf & "            ,SpesoLocoCash=0"
        sql += vbCrLf & "            ,SpesoLocoDeb=0"
        sql += vbCrLf & "            ,SpesoLocoOther=0"
        sql += vbCrLf & "            ,OngLocoCash=0"
        sql += vbCrLf & "            ,OngFornitoriLoco=0"
        sql += vbCrLf & "            ,ForLocoDaHQ=0"
        sql += vbCrLf & "            ,SaldoRicevuti=0"
        sql += vbCrLf & "            ,RimborsiAOng=0"
        sql += vbCrLf & "            ,RimborsiRicevuti=0"
        sql += vbCrLf & "            ,LoanRec=0"
        sql += vbCrLf & "            ,LoanSent=0"
        sql += vbCrLf & "            ,BankBalance=0"
        sql += vbCrLf & "            ,SafeBalance=0"
        sql += vbCrLf & "            ,UltimoReport=0"
        sql += vbCrLf & "            ,s_budgetapproved=0"
        sql += vbCrLf & "            ,S_contabilità=0"
        sql += vbCrLf & "            ,S_contabilitàEl=0"
        sql += vbCrLf & "            ,PQuotaOng=0"
        sql += vbCrLf & "            ,PQuotaPartners=0"
        sql += vbCrLf & "            ,PForfait=0"
        sql += vbCrLf & "            ,QuotaOng=0"
        sql += vbCrLf & "            ,QuotaPartners=0"
        sql += vbCrLf & "            ,QuotaOng1=0"
        sql += vbCrLf & "            ,QuotaPartners1=0"
        sql += vbCrLf & "            ,Forfait=0"
        sql += vbCrLf & "            ,Forfait1=0"
        sql += vbCrLf & "            ,Introiti=0"
        sql += vbCrLf & "            ,DebitiSad=0"
        sql += vbCrLf & "            ,Compensazioni=0"
        sql += vbCrLf & "            ,AltriDebitiF=0"
        ' C_Progetto is a Double concatenated through VB's default number-to-text conversion. A
        ' whole-number id renders without a decimal separator, and the same text is used in every
        ' filter below.
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)


        ' The same resets are repeated with one column per statement. A combined UPDATE fails as a
        ' whole if any one of its columns is missing, and the handler then skips it entirely.
        ' Issued separately, each existing column is still reset even when another column's
        ' statement fails.
        cn.Execute("UPDATE StampaSal SET Sent=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET Ricevuto=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET SentNotEntered=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET Speso=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET FornitoriLoco=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET AltriDebiti=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET ExpLoco=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET FornitoriItalia=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET FornitoriDebiti=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET SpesoItalia=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET SpesoLoco=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET SpesoLocoCash=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET SpesoLocoDeb=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET SpesoLocoOther=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET OngLocoCash=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET OngFornitoriLoco=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET ForLocoDaHQ=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET SaldoRicevuti=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET RimborsiAOng=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET RimborsiRicevuti=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET LoanRec=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET LoanSent=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET BankBalance=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET SafeBalance=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET UltimoReport=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET s_budgetapproved=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET S_contabilità=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET S_contabilitàEl=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET PQuotaOng=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET PQuotaPartners=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET PForfait=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET QuotaOng=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET QuotaPartners=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET QuotaOng1=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET QuotaPartners1=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET Forfait=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET Forfait1=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET Introiti=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET DebitiSad=0 where  idprogetto = " & C_Progetto)
        ' These resets also cover the four columns left out of both the INSERT and the combined
        ' UPDATE (SaldoCash, BudgetForfait, AtDisposal, SaldoDisponibile), turning their initial
        ' NULL into 0.
        cn.Execute("UPDATE StampaSal SET SaldoCash=0 where  idprogetto = " & C_Progetto)

        cn.Execute("UPDATE StampaSal SET BudgetForfait=0 where  idprogetto = " & C_Progetto)
        cn.Execute("UPDATE StampaSal SET AtDisposal=0 where  idprogetto = " & C_Progetto)
        cn.Execute("UPDATE StampaSal SET SaldoDisponibile= 0 where  idprogetto = " & C_Progetto)
        cn.Execute("UPDATE StampaSal SET Compensazioni=0 where  idprogetto = " & C_Progetto)
        cn.Execute("UPDATE StampaSal SET AltriDebitiF= 0 where  idprogetto = " & C_Progetto)

        ' idValuta and the four dates are rewritten on every call. An existing row therefore takes
        ' the currency and period passed this time, not those it was inserted with. The date texts
        ' use the same implicit conversion as the INSERT.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & "  idValuta= " & C_Valuta
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)

        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " DataAvvio= '" & DataAvvio & "'"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & "  DataClose= '" & DataClose & "'"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)

        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " DataInizio= '" & DataInizio & "'"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)

        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " DataFine= '" & DataFine & "'"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)

        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " idValuta= " & C_Valuta
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)

        On Error GoTo errore

        ' Most figures below follow one pattern: SET col = (aggregate) WHERE idprogetto = X AND
        ' NOT (same aggregate) IS NULL. SUM over no rows yields NULL, and then the WHERE excludes
        ' the row, so the column keeps the 0 from the reset instead of becoming NULL. Example:
        ' with no rows in the view Speso stays 0; with rows of 120.50 and 79.50 it becomes 200.00.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " Speso= "
        sql += vbCrLf & " ("
        ' The view name is built by appending NomePc, so that object must already exist when
        ' CaricaFin runs. No project or date filter is added here, so Speso is the sum of
        ' PagatoLoco over every row the view returns. If the view is missing, the statement fails,
        ' is skipped, and Speso stays 0.
        sql += vbCrLf & " Select Sum(PagatoLoco) as PagatoLoco from VediLocoSal" & NomePc
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " Select Sum(PagatoLoco) as PagatoLoco from VediLocoSal" & NomePc
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' OngLocoCash sums AvereRendiconto for the project's accounting lines on accounts whose
        ' group matches 'C.IV.%.2', within the period. The CASE turns an empty sum into 0, so the
        ' value written is never NULL and the trailing NOT ... IS NULL test always passes.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " OngLocoCash= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "  SELECT"
        sql += vbCrLf & "  CASE WHEN "
        sql += vbCrLf & "    SUM( AvereRendiconto) "
        sql += vbCrLf & "  IS NULL THEN 0 ELSE "
        sql += vbCrLf & "    CAST(SUM(AvereRendiconto)  AS decimal(18, 2)) "
        sql += vbCrLf & "  END AS Ripartito"
        sql += vbCrLf & "   From"
        ' NomeContabilità supplies the accounting table name. It is aliased C and joined to conti
        ' to reach each line's IdGruppi, and the same table is used again as alias D in the
        ' correlated subquery.
        sql += vbCrLf & "   " & NomeContabilità & " C inner join conti on conti.idconto=c.idconto   "
        sql += vbCrLf & "   Where "
        sql += vbCrLf & "   (C.idprogettorendiconto=" & C_Progetto
        ' When S_Unione is set, Stringa_Unione is appended inside the same parentheses as the
        ' project test. Its text therefore extends the project condition before the closing
        ' parenthesis and must be a fragment valid at that point. The same insertion is repeated
        ' in every accounting aggregate below.
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        ' LIKE treats '%' as a wildcard, so 'C.IV.%.2' matches any group that starts with 'C.IV.'
        ' and ends with '.2', for example 'C.IV.1.2' or 'C.IV.3.2'.
        sql += vbCrLf & "  and (conti.IdGruppi like N'C.IV.%.2')"
        ' This period filter uses BETWEEN with StringaData on both bounds, so the start and end
        ' dates are both included. DataRep chooses the tested column: datatransazione when False,
        ' DataReport when True. Few figures here are bounded at both ends; most below only cap at
        ' DataFine.
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and C"
            If DataRep = False Then
                sql += ".datatransazione between "
            Else
                sql += ".DataReport between "
            End If
            sql += StringaData(DataInizio)
            sql += vbCrLf & "  and " & StringaData(DataFine)
        End If
        ' The NOT EXISTS drops a line when its transaction (same numerotransazione and idsede) has
        ' another line, with a different idtransazione, also on a 'C.IV.%.2' account. Example:
        ' moving 300 between two such accounts creates an Avere line of 300 and a matching Dare
        ' line. The Avere line is excluded because its partner matches, so the internal move adds
        ' nothing.
        sql += vbCrLf & "   and not exists "
        sql += vbCrLf & "   ("
        sql += vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql += vbCrLf & "   where D.numerotransazione =C.NumeroTransazione"
        sql += vbCrLf & "   and D.idsede =C.IdSede"
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  (conti.IdGruppi like N'C.IV.%.2')"
        sql += vbCrLf & "  and not "
        sql += vbCrLf & "  (d.idtransazione=c.idtransazione)"
        sql += vbCrLf & "   )     "
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        ' The guard repeats the whole aggregate, built under the same conditions. Any change to
        ' the assigned subquery must be made identically here, or the guard and the value will
        ' test different sets of rows.
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & "  SELECT"
        sql += vbCrLf & "  CASE WHEN "
        sql += vbCrLf & "    SUM( AvereRendiconto) "
        sql += vbCrLf & "  IS NULL THEN 0 ELSE "
        sql += vbCrLf & "    CAST(SUM(AvereRendiconto)  AS decimal(18, 2)) "
        sql += vbCrLf & "  END AS Ripartito"
        sql += vbCrLf & "   From"
        sql += vbCrLf & "   " & NomeContabilità & " C inner join conti on conti.idconto=c.idconto   "
        sql += vbCrLf & "   Where "
        sql += vbCrLf & "   (C.idprogettorendiconto=" & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and (conti.IdGruppi like N'C.IV.%.2')"
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and C"
            If DataRep = False Then
                sql += ".datatransazione between "
            Else
                sql += ".DataReport between "
            End If
            sql += StringaData(DataInizio)
            sql += vbCrLf & "  and " & StringaData(DataFine)
        End If
        sql += vbCrLf & "   and not exists "
        sql += vbCrLf & "   ("
        sql += vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql += vbCrLf & "   where D.numerotransazione =C.NumeroTransazione"
        sql += vbCrLf & "   and D.idsede =C.IdSede"
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  (conti.IdGruppi like N'C.IV.%.2')"
        sql += vbCrLf & "  and not "
        sql += vbCrLf & "  (d.idtransazione=c.idtransazione)"
        sql += vbCrLf & "   )     "
        sql += vbCrLf & ") IS NULL"
        ' SalvaInTxtComando receives the finished SQL text just before it is executed; in this
        ' routine it is called for this statement only.
        SalvaInTxtComando(sql)
        cn.Execute(sql)

        ' SpesoLoco, SpesoItalia, AltriDebiti, FornitoriLoco and ExpLoco follow the Speso pattern.
        ' Each sums PagatoLoco from its own NomePc-suffixed view, unfiltered here, and is left at
        ' 0 when the view returns no rows.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " SpesoLoco= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "Select SUM(PagatoLoco) as PagatoLoco From VediLoco" & NomePc
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " Select Sum(PagatoLoco) as PagatoLoco from VediLoco" & NomePc
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' SpesoItalia reads the VediNonLoco view. It and SpesoLoco are only stored; neither
        ' appears in the balance formulas computed at the end.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " SpesoItalia= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "Select SUM(PagatoLoco) as PagatoLoco From VediNonLoco" & NomePc
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " Select Sum(PagatoLoco) as PagatoLoco from VediNonLoco" & NomePc
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' AltriDebiti is subtracted from Ricevuto in SaldoRicevuti at the end, so a value left at
        ' 0 here raises that balance.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " AltriDebiti= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "Select SUM(PagatoLoco) as PagatoLoco From VediLocoAltri" & NomePc
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " Select Sum(PagatoLoco) as PagatoLoco from VediLocoAltri" & NomePc
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' FornitoriLoco also enters SaldoRicevuti as a subtraction, alongside Speso, ExpLoco and
        ' AltriDebiti.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " FornitoriLoco= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "Select SUM(PagatoLoco) as PagatoLoco From VediFornitoriPagatiLoco" & NomePc
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " Select Sum(PagatoLoco) as PagatoLoco from VediFornitoriPagatiLoco" & NomePc
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' ExpLoco is the last of the four view sums that SaldoRicevuti subtracts. Its guard reads
        ' the same view with the same SUM, so both halves see the same rows.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " ExpLoco= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "Select SUM(PagatoLoco) as PagatoLoco From VediExpLoco" & NomePc
        sql += vbCrLf & " )"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & "Select SUM(PagatoLoco) as PagatoLoco From VediExpLoco" & NomePc
        sql += vbCrLf & " ) IS NULL"
        cn.Execute(sql)

        ' Compensazioni is the net Dare minus Avere on the single account returned by
        ' F_ContoCompensazioni, for dates strictly below the bound MinoreStringaData builds from
        ' DataFine. With no lower bound it is a running total from the start of the books. It is
        ' added in both SaldoRicevuti and AtDisposal.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " Compensazioni= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        ' F_ContoCompensazioni and the three Id_conto functions are called again when the guard
        ' half is built. Each is therefore evaluated twice per statement, and both calls must
        ' return the same id for the guard to match the value.
        sql += vbCrLf & "  P.idconto = " & F_ContoCompensazioni()
        ' Both dates are tested here, yet only DataFine enters the filter; DataInizio plays no
        ' part in this cumulative figure.
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "P.datatransazione < "
            Else
                sql += vbCrLf & "P.DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        ' A line is excluded when its transaction, matched on numerotransazione and idsede, also
        ' has a line on any account returned by Id_contoApertura, Id_contoChiusuraE or
        ' Id_contoChiusuraP. The same exclusion recurs in LoanSent, LoanRec, Sent, Ricevuto,
        ' Introiti, FornitoriDebiti and AltriDebitiF.
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & "select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ContoCompensazioni()
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "P.datatransazione < "
            Else
                sql += vbCrLf & "P.DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        'Prestiti Ricevuti se negativi vuol dire che sono stati restituiti
        sql = "UPDATE StampaSal SET"
        ' LoanSent sums only the Dare side, and LoanRec below only the Avere side, of the account
        ' from F_ContoPrestitiAProgetti, under the same cumulative cap and exclusion. Example:
        ' Dare lines of 500 and Avere lines of 200 give LoanSent 500 and LoanRec 200. AtDisposal
        ' then changes by 200 - 500 = -300.
        sql += vbCrLf & " LoanSent= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "select sum(DareRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ContoPrestitiAProgetti()
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                ' The date column is unqualified here. In this subquery it resolves to alias P,
                ' because B exists only inside the inner NOT EXISTS.
                sql += vbCrLf & "  datatransazione < "
            Else
                sql += vbCrLf & "  DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & "select sum(DareRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ContoPrestitiAProgetti()
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "  datatransazione < "
            Else
                sql += vbCrLf & "  DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' LoanRec shares LoanSent's account and filters but sums AvereRendiconto. The two must be
        ' changed together to stay comparable inside AtDisposal.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " LoanRec= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "select sum(AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ContoPrestitiAProgetti()
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "P.datatransazione < "
            Else
                sql += vbCrLf & "P.DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & "select sum(AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ContoPrestitiAProgetti()
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "P.datatransazione < "
            Else
                sql += vbCrLf & "P.DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' RimborsiAOng is net Dare minus Avere on the account from F_ProgettiDebiti_V_Ong, capped
        ' at DataFine. It keeps a line only when its transaction has some line (possibly itself)
        ' on an account whose group starts with 'C.IV.'. It does not apply the opening and closing
        ' exclusion. AtDisposal subtracts it.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " RimborsiAOng= "
        sql += vbCrLf & " ("
        sql += vbCrLf & " select sum(DareRendiconto -AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ProgettiDebiti_V_Ong()
        ' RimborsiAOng and RimborsiRicevuti test only DataFine before adding the cap, not the pair
        ' of dates the other figures check.
        If IsDate(DataFine) = True Then
            sql += vbCrLf & "  and P"
            If DataRep = False Then
                sql += vbCrLf & ".datatransazione < "
            Else
                sql += vbCrLf & ".DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "   and  exists "
        sql += vbCrLf & "   ("
        sql += vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql += vbCrLf & "   where D.numerotransazione =P.NumeroTransazione"
        sql += vbCrLf & "   and D.idsede =P.IdSede"
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  (conti.IdGruppi like N'C.IV.%')"
        sql += vbCrLf & "   )     "
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " select sum(DareRendiconto -AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ProgettiDebiti_V_Ong()
        If IsDate(DataFine) = True Then
            sql += vbCrLf & "  and P"
            If DataRep = False Then
                sql += vbCrLf & ".datatransazione < "
            Else
                sql += vbCrLf & ".DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "   and  exists "
        sql += vbCrLf & "   ("
        sql += vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql += vbCrLf & "   where D.numerotransazione =P.NumeroTransazione"
        sql += vbCrLf & "   and D.idsede =P.IdSede"
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  (conti.IdGruppi like N'C.IV.%')"
        sql += vbCrLf & "   )     "
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' RimborsiRicevuti is net Dare minus Avere on the account from F_ProgettiCreditiOng before
        ' DataFine, with no transaction-level filter. It is stored but none of the derived columns
        ' at the end read it.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " RimborsiRicevuti= "
        sql += vbCrLf & " ("
        sql += vbCrLf & " select sum(DareRendiconto -AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ProgettiCreditiOng()
        If IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "  datatransazione < "
            Else
                sql += vbCrLf & "  DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " select sum(DareRendiconto -AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ProgettiCreditiOng()
        If IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "  datatransazione < "
            Else
                sql += vbCrLf & "  DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' Sent is net Dare minus Avere on the account from F_ContoInvii, cumulative to DataFine,
        ' excluding transactions that touch the opening or closing accounts. It is stored only;
        ' none of the final formulas read it.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " Sent= "
        sql += vbCrLf & " ("
        sql += vbCrLf & " select sum(DareRendiconto -AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ContoInvii()
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and P"
            If DataRep = False Then
                sql += vbCrLf & ".datatransazione < "
            Else
                sql += vbCrLf & ".DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " select sum(DareRendiconto -AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ContoInvii()
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and P"
            If DataRep = False Then
                sql += vbCrLf & ".datatransazione < "
            Else
                sql += vbCrLf & ".DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' Ricevuto reverses the sign, summing Avere minus Dare on the account from
        ' F_ContoTransfers, so credits count as positive. Example: Avere 1,000 and Dare 150 give
        ' Ricevuto 850, which is the starting value of SaldoRicevuti.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " Ricevuto= "
        sql += vbCrLf & " ("
        sql += vbCrLf & " select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ContoTransfers()
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and P"
            If DataRep = False Then
                sql += vbCrLf & ".datatransazione < "
            Else
                sql += vbCrLf & ".DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  P.idconto = " & F_ContoTransfers()
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and P"
            If DataRep = False Then
                sql += vbCrLf & ".datatransazione < "
            Else
                sql += vbCrLf & ".DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' CambioIntroito holds the account id for Introiti. F_AvereIntroitiDonor is tried first,
        ' and Id_ContoIntroiti is the fallback when IsNt reports true. If the fallback also fails
        ' that test, the whole Introiti update is skipped and the column stays 0.
        Dim CambioIntroito As Double
        CambioIntroito = F_AvereIntroitiDonor()
        If IsNt(CambioIntroito) = True Then CambioIntroito = Id_ContoIntroiti()
        If IsNt(CambioIntroito) = False Then
            On Error GoTo errore
            sql = "UPDATE StampaSal SET"
            sql += vbCrLf & " Introiti= "
            sql += vbCrLf & " ("
            ' The Like test on the lowercased Nome_Azienda picks one of two variants. When it
            ' matches, only AvereRendiconto is summed, and the transaction must also contain a
            ' line satisfying StringaFinCash. Otherwise net Avere minus Dare is summed with no
            ' such requirement. The test is repeated for the guard, so both halves always use the
            ' same variant.
            If LCase(Nome_Azienda) Like "*evdarex*" Then
                sql += vbCrLf & " select sum(AvereRendiconto) as pagatoloco"
            Else
                sql += vbCrLf & " select sum(AvereRendiconto  - DareRendiconto) as pagatoloco"
            End If
            sql += vbCrLf & "  from " & NomeContabilità & " AS P"
            sql += vbCrLf & "  where "
            sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then sql += vbCrLf & Stringa_Unione
            sql += vbCrLf & " )  "
            sql += vbCrLf & "  and "
            sql += vbCrLf & "  P.idconto= " & CambioIntroito
            If LCase(Nome_Azienda) Like "*evdarex*" Then
                sql += vbCrLf & "  and ( EXISTS"
                sql += vbCrLf & "  (SELECT B.idconto FROM  " & NomeContabilità & " AS B  "
                sql += vbCrLf & "   inner join conti c on c.idconto = b.idconto"
                sql += vbCrLf & "   WHERE"
                sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
                sql += vbCrLf & "  and B.idsede = P.idsede)"
                sql += vbCrLf & "  and "
                ' StringaFinCash's text is appended after 'and' inside an EXISTS where conti is
                ' joined as c. Its condition is therefore evaluated against each line B of the
                ' same transaction.
                sql += StringaFinCash()
                sql += vbCrLf & " )) "
            End If
            ' Introiti has no date filter at all. It covers the project's lines on that account at
            ' any date, minus transactions touching the opening or closing accounts.
            sql += vbCrLf & "  and (NOT EXISTS"
            sql += vbCrLf & "  (SELECT B.idconto FROM  " & NomeContabilità & " AS B  "
            sql += vbCrLf & "   WHERE"
            sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
            sql += vbCrLf & "  and B.idsede = P.idsede)"
            sql += vbCrLf & "  and ("
            sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
            sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
            sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
            sql += vbCrLf & " ))) "
            sql += vbCrLf & ")"
            sql += vbCrLf & " where  idprogetto = " & C_Progetto
            sql += vbCrLf & " AND NOT ("
            If LCase(Nome_Azienda) Like "*evdarex*" Then
                sql += vbCrLf & " select sum(AvereRendiconto) as pagatoloco"
            Else
                sql += vbCrLf & " select sum(AvereRendiconto  - DareRendiconto) as pagatoloco"
            End If
            sql += vbCrLf & "  from " & NomeContabilità & " AS P"
            sql += vbCrLf & "  where "
            sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then sql += vbCrLf & Stringa_Unione
            sql += vbCrLf & " )  "
            sql += vbCrLf & "  and "
            sql += vbCrLf & "  P.idconto= " & CambioIntroito
            If LCase(Nome_Azienda) Like "*evdarex*" Then
                sql += vbCrLf & "  and ( EXISTS"
                sql += vbCrLf & "  (SELECT B.idconto FROM  " & NomeContabilità & " AS B  "
                sql += vbCrLf & "   inner join conti c on c.idconto = b.idconto"
                sql += vbCrLf & "   WHERE"
                sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
                sql += vbCrLf & "  and B.idsede = P.idsede)"
                sql += vbCrLf & "  and "
                sql += StringaFinCash()
                sql += vbCrLf & " )) "
            End If
            sql += vbCrLf & "  and (NOT EXISTS"
            sql += vbCrLf & "  (SELECT B.idconto FROM  " & NomeContabilità & " AS B  "
            sql += vbCrLf & "   WHERE"
            sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
            sql += vbCrLf & "  and B.idsede = P.idsede)"
            sql += vbCrLf & "  and ("
            sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
            sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
            sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
            sql += vbCrLf & " ))) "
            sql += vbCrLf & ") IS NULL"
            cn.Execute(sql)
        End If

        ' FornitoriDebiti is net Avere minus Dare over lines linked to a contact (idcontatto > 0)
        ' whose contatti.idstato is above 1, on any account. It is cumulative to DataFine and
        ' excludes opening and closing transactions. It is subtracted from SaldoRicevuti to give
        ' SaldoDisponibile.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " FornitoriDebiti= "
        sql += vbCrLf & " ("
        sql += vbCrLf & " select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P inner join contatti on P.idcontatto=contatti.idcontatto"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        ' The inner join to contatti drops lines whose idcontatto has no contatti row, so only
        ' lines with an existing contact of idstato above 1 count.
        sql += vbCrLf & "P.idcontatto > 0 and contatti.idstato> 1"
        If IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "P.datatransazione  "
            Else
                sql += vbCrLf & "P.DataReport  "
            End If
            ' Here the less-than sign is placed on its own line before MinoreStringaData's text,
            ' rather than after the column name as earlier. The resulting condition is the same
            ' strict comparison.
            sql += vbCrLf & "  <" & MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P inner join contatti on P.idcontatto=contatti.idcontatto"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "P.idcontatto > 0 and contatti.idstato> 1"
        If IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "P.datatransazione  "
            Else
                sql += vbCrLf & "P.DataReport  "
            End If
            sql += vbCrLf & "  <" & MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' AltriDebitiF is net Avere minus Dare over lines whose Loco is 1 or -1, on accounts with
        ' IdMastro 2 whose group starts with 'C.' or 'D.', and with no contact. The contact test
        ' keeps it disjoint from FornitoriDebiti's contact-linked lines. SaldoRicevuti subtracts
        ' it.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " AltriDebitiF= "
        sql += vbCrLf & " ("
        sql += vbCrLf & " select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P inner join Conti on P.idconto=conti.idconto"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & " (p.Loco = 1 OR p.Loco = -1)"
        sql += vbCrLf & "  and "
        sql += vbCrLf & " ((Conti.IdMastro = 2) AND (Conti.idgruppi like 'C.%' OR Conti.idgruppi like 'D.%'))"
        sql += vbCrLf & "  AND NOT (P.idcontatto > 0)"
        If IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "P.datatransazione  "
            Else
                sql += vbCrLf & "P.DataReport  "
            End If
            sql += vbCrLf & "  <" & MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " select sum(AvereRendiconto-DareRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P inner join Conti on P.idconto=conti.idconto"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & " (p.Loco = 1 OR p.Loco = -1)"
        sql += vbCrLf & "  and "
        sql += vbCrLf & " ((Conti.IdMastro = 2) AND (Conti.idgruppi like 'C.%' OR Conti.idgruppi like 'D.%'))"
        sql += vbCrLf & "  AND NOT (P.idcontatto > 0)"
        If IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "P.datatransazione  "
            Else
                sql += vbCrLf & "P.DataReport  "
            End If
            sql += vbCrLf & "  <" & MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & "  and (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede)"
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  b.Idconto=" & Id_contoApertura()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        sql += vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        sql += vbCrLf & " ))) "
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' ForLocoDaHQ is net Dare minus Avere over contact-linked lines (contatti.idstato above
        ' 1), capped at DataFine. The line's transaction must have another line, with a different
        ' idtransazione, on a 'C.IV.%.1' account. Unlike OngLocoCash, which excludes such
        ' partners, this requires one. It is stored only.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " ForLocoDaHQ= "
        sql += vbCrLf & " ("
        sql += vbCrLf & " select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " C inner join contatti on C.idcontatto=contatti.idcontatto"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  contatti.idstato> 1"
        sql += vbCrLf & "   and  exists "
        sql += vbCrLf & "   ("
        sql += vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql += vbCrLf & "   where D.numerotransazione =C.NumeroTransazione"
        sql += vbCrLf & "   and D.idsede =C.IdSede"
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  (conti.IdGruppi like N'C.IV.%.1')"
        sql += vbCrLf & "  and not "
        sql += vbCrLf & "  (d.idtransazione=c.idtransazione)"
        sql += vbCrLf & "   )     "
        If IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "  C.datatransazione "
            Else
                sql += vbCrLf & "  C.DataReport "
            End If
            sql += vbCrLf & "  <" & MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " C inner join contatti on C.idcontatto=contatti.idcontatto"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  contatti.idstato> 1"
        sql += vbCrLf & "   and  exists "
        sql += vbCrLf & "   ("
        sql += vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
        sql += vbCrLf & "   where D.numerotransazione =C.NumeroTransazione"
        sql += vbCrLf & "   and D.idsede =C.IdSede"
        sql += vbCrLf & "  and "
        sql += vbCrLf & "  (conti.IdGruppi like N'C.IV.%.1')"
        sql += vbCrLf & "  and not "
        sql += vbCrLf & "  (d.idtransazione=c.idtransazione)"
        sql += vbCrLf & "   )     "
        If IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & "  C.datatransazione "
            Else
                sql += vbCrLf & "  C.DataReport "
            End If
            sql += vbCrLf & "  <" & MinoreStringaData(DataFine)
        End If
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' SafeBalance is net Dare minus Avere on accounts whose group is exactly 'C.IV.2.2' or
        ' 'C.IV.3.2', from the F_DataEsercizio date to DataFine, both included. It has no NOT ...
        ' IS NULL guard, so with no matching lines the column becomes NULL. The NULL sweep below
        ' turns it back into 0 before SaldoCash adds it.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " SafeBalance= "
        sql += vbCrLf & " ("
        sql += vbCrLf & " select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " AS P INNER JOIN CONTI ON P.Idconto=conti.idconto"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  (IdGruppi = N'C.IV.2.2') OR (IdGruppi = N'C.IV.3.2') "
        sql += vbCrLf & " )"
        ' DataEsercizio is fetched once and reused by BankBalance below, so both balances share
        ' the same starting date. If F_DataEsercizio raises, the assignment is skipped and the
        ' variable keeps Date's default value.
        Dim DataEsercizio As Date
        DataEsercizio = F_DataEsercizio()
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & " P.datatransazione between "
            Else
                sql += vbCrLf & " P.DataReport between "
            End If
            ' The lower bound is DataEsercizio rather than DataInizio. The balance therefore
            ' accumulates from that date up to and including DataFine, whatever the period start.
            sql += StringaData(DataEsercizio)
            sql += vbCrLf & "  and " & StringaData(DataFine)
        End If
        sql += vbCrLf & ")"
        ' Without a NOT ... IS NULL clause, this WHERE always updates the project's row, even when
        ' the sum is NULL.
        sql += vbCrLf & " where idprogetto = " & C_Progetto
        cn.Execute(sql)

        ' BankBalance applies the same sum to group 'C.IV.1.2' only and tests just DataFine before
        ' adding the range. Like SafeBalance it has no guard and relies on the later sweep.
        ' SaldoCash is the sum of the two.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " BankBalance= "
        sql += vbCrLf & " ("
        sql += vbCrLf & " select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
        sql += vbCrLf & "  from " & NomeContabilità & " P INNER JOIN CONTI ON P.Idconto=conti.idconto"
        sql += vbCrLf & "  where "
        sql += vbCrLf & "  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        sql += vbCrLf & "  and ("
        sql += vbCrLf & "  IdGruppi = N'C.IV.1.2' "
        sql += vbCrLf & " )"
        If IsDate(DataFine) = True Then
            sql += vbCrLf & "  and "
            If DataRep = False Then
                sql += vbCrLf & " P.datatransazione between "
            Else
                sql += vbCrLf & " P.DataReport between "
            End If
            sql += StringaData(DataEsercizio)
            sql += vbCrLf & "  and " & StringaData(DataFine)
        End If
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)

        ' OngFornitoriLoco starts from PartitaDoppiaRipartizioni joined to accounting lines of the
        ' same transaction and site. The CASE returns 0 when nothing matches, so the column never
        ' becomes NULL and needs no guard.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " OngFornitoriLoco= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "   SELECT"
        sql += vbCrLf & "   CASE WHEN "
        sql += vbCrLf & "        SUM(DareRendiconto - AvereRendiconto) "
        sql += vbCrLf & "   IS NULL THEN 0 ELSE "
        sql += vbCrLf & "        SUM(DareRendiconto - AvereRendiconto)  "
        sql += vbCrLf & "   END AS Ripartito"
        sql += vbCrLf & "   From"
        sql += vbCrLf & "   PartitaDoppiaRipartizioni"
        sql += vbCrLf & "   INNER JOIN  " & NomeContabilità & " AS P ON PartitaDoppiaRipartizioni.NumeroTransazione = P.NumeroTransazione and "
        sql += vbCrLf & "   PartitaDoppiaRipartizioni.idsede = P.idsede"
        sql += vbCrLf & "   Where "
        ' Lines on the two accounts returned by F_IdContoTransitorio and F_IdContoTransitorioE are
        ' left out of the sum by these NOT tests.
        sql += vbCrLf & "   (Not (P.idconto = " & F_IdContoTransitorio() & "))"
        sql += vbCrLf & "   and (Not (P.idconto = " & F_IdContoTransitorioE() & "))"
        sql += vbCrLf & "  AND (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql += vbCrLf & Stringa_Unione
        sql += vbCrLf & " )  "
        If IsDate(DataInizio) = True And IsDate(DataFine) = True Then
            sql += vbCrLf & "  and P"
            If DataRep = False Then
                sql += vbCrLf & ".datatransazione < "
            Else
                sql += vbCrLf & ".DataReport < "
            End If
            sql += MinoreStringaData(DataFine)
        End If
        ' The EXISTS checks the transaction named on the allocation row by
        ' NumeroTransazioneOrigine and IdSedeOrigine, not P's own transaction. A line counts only
        ' if that origin transaction has a contact with idstato above 1.
        sql += vbCrLf & "   and exists "
        sql += vbCrLf & "   ("
        sql += vbCrLf & "    select B.idcontatto from  " & NomeContabilità & "  AS B inner join contatti on contatti.idcontatto=B.idcontatto   "
        sql += vbCrLf & "   where B.numerotransazione =PartitaDoppiaRipartizioni.NumeroTransazioneOrigine"
        sql += vbCrLf & "   and B.idsede =PartitaDoppiaRipartizioni.IdSedeOrigine"
        sql += vbCrLf & "  and (     "
        sql += vbCrLf & "  (contatti.Idstato>1)"
        sql += vbCrLf & "    )     "
        sql += vbCrLf & "   )     "
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto

        cn.Execute(sql)

        ' The percentage inputs come from the project's PROGETTI row. PQuotaOng takes QuotaOng and
        ' stays 0 if the row or the value is missing.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " PQuotaOng= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "Select QuotaOng FROM PROGETTI where id = " & C_Progetto
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT  ("
        sql += vbCrLf & "Select QuotaOng FROM PROGETTI where id = " & C_Progetto
        sql += vbCrLf & ") IS NULL"
        cn.Execute(sql)

        ' PQuotaPartners is written twice: first as QuotaTerzi plus QuotaVal, then by the next
        ' statement as QuotaVal alone, so the stored value is the second. Neither has a guard, so
        ' a missing PROGETTI row makes the column NULL until the sweep sets it to 0.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " PQuotaPartners= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "Select QuotaTerzi+QuotaVal FROM PROGETTI where id = " & C_Progetto
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)

        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " PQuotaPartners= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "Select QuotaVal FROM PROGETTI where id = " & C_Progetto
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)

        ' PForfait sums QuotaForfait over ContiForfait rows whose account belongs to the project
        ' through conti.idprogetto. Unlike the accounting figures, S_Unione does not widen this
        ' filter.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " PForfait= "
        sql += vbCrLf & " ("
        sql += vbCrLf & " SELECT   "
        sql += vbCrLf & "  SUM(ContiForfait.QuotaForfait) AS Forfait"
        sql += vbCrLf & "  FROM "
        sql += vbCrLf & "  ContiForfait INNER JOIN"
        sql += vbCrLf & "  conti ON ContiForfait.IDconto = conti.IdConto"
        sql += vbCrLf & "  Where conti.idprogetto = " & C_Progetto
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & " SELECT   "
        sql += vbCrLf & "  SUM(ContiForfait.QuotaForfait) AS Forfait"
        sql += vbCrLf & "  FROM "
        sql += vbCrLf & "  ContiForfait INNER JOIN"
        sql += vbCrLf & "  conti ON ContiForfait.IDconto = conti.IdConto"
        sql += vbCrLf & "  Where conti.idprogetto = " & C_Progetto
        sql += vbCrLf & " ) IS NULL"
        cn.Execute(sql)

        ' The three SpesoLoco breakdowns read VediCashLoco, VediFornitoriLoco and VediAltriLoco
        ' with the NomePc suffix and follow the guarded pattern. Each stays 0 when its view has no
        ' rows.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " SpesoLocoCash= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "select sum(PagatoLoco) as eleggibile from VediCashLoco" & NomePc
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & "select sum(PagatoLoco) as eleggibile from VediCashLoco" & NomePc
        sql += vbCrLf & " ) IS NULL"
        cn.Execute(sql)

        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " SpesoLocoDeb= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "select sum(PagatoLoco) as eleggibile from VediFornitoriLoco" & NomePc
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & "select sum(PagatoLoco) as eleggibile from VediFornitoriLoco" & NomePc
        sql += vbCrLf & " ) IS NULL"
        cn.Execute(sql)

        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " SpesoLocoOther= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "select sum(PagatoLoco) as eleggibile from VediAltriLoco" & NomePc
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & "select sum(PagatoLoco) as eleggibile from VediAltriLoco" & NomePc
        sql += vbCrLf & " ) IS NULL"
        cn.Execute(sql)


        ' S_contabilità and S_contabilitàEl both read the salElig view: the first sums
        ' Contabilizzato, the second eleggibile. S_contabilitàEl later drives QuotaOng1 and
        ' QuotaPartners1.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " S_contabilità= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "select sum(Contabilizzato) as eleggibile from salElig" & NomePc
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & "select sum(Contabilizzato) as eleggibile from salElig" & NomePc
        sql += vbCrLf & " ) IS NULL"
        cn.Execute(sql)

        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " S_contabilitàEl= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "select sum(eleggibile) as eleggibile from salElig" & NomePc
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & "select sum(eleggibile) as eleggibile from salElig" & NomePc
        sql += vbCrLf & " ) IS NULL"
        cn.Execute(sql)

        ' Forfait sums eleggibile from the ContForfait view. At the end it is scaled by PForfait
        ' into Forfait1.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " Forfait= "
        sql += vbCrLf & " ("
        sql += vbCrLf & "select sum(eleggibile) as eleggibile from ContForfait" & NomePc
        sql += vbCrLf & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        sql += vbCrLf & " AND NOT ("
        sql += vbCrLf & "select sum(eleggibile) as eleggibile from ContForfait" & NomePc
        sql += vbCrLf & " ) IS NULL"
        cn.Execute(sql)

        ' C_ValutaReport is the project's report currency from F_ValutaReport. Comparing it with
        ' C_Valuta chooses whether budget amounts are summed as stored or converted.
        Dim C_ValutaReport As Double
        C_ValutaReport = F_ValutaReport(C_Progetto)
        Dim Cambio_Progetto As Integer
        ' The budget rate is kept as an Integer scaled by 10000, and Int drops the fraction for
        ' positive values. Example: a rate of 1.23456 gives 12345.6, stored as 12345, so the SQL
        ' below converts at 1.2345. A rate above 214748.3647 overflows Integer; the handler then
        ' skips the assignment and Cambio_Progetto stays 0.
        Cambio_Progetto = Int(F_TassoBudget(C_Progetto) * 10000)

        ' N_revisione chooses the budget column: 0 reads BudgetProposal and 1 to 5 read
        ' BudgetRevised1 to BudgetRevised5. In the first and last branches, any other value falls
        ' back to BudgetProposal. In the middle branch, 0 reads BudgetApproved instead.
        sql = "UPDATE StampaSal  SET s_budgetapproved ="
        ' When the currency equals the report currency, amounts are summed unconverted. Example:
        ' N_revisione 2 gives sum(NomeBudget.BudgetRevised2).
        If C_Valuta = C_ValutaReport Then
            sql += vbCrLf & " ( SELECT "
            If N_revisione = 0 Then
                sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetProposal) as Budget "
            Else
                If N_revisione = 1 Then
                    sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised1) as Budget "
                Else
                    If N_revisione = 2 Then
                        sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised2) as Budget "
                    Else
                        If N_revisione = 3 Then
                            sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised3) as Budget "
                        Else
                            If N_revisione = 4 Then
                                sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised4) as Budget "
                            Else
                                If N_revisione = 5 Then
                                    sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised5) as Budget "
                                Else
                                    sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetProposal) as Budget "
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Else
            ' When C_Valuta is 1001 or IsNt reports true for it, revisions 1 to 5 are divided by
            ' Cambio_Progetto and then multiplied by 10000, evaluated left to right as (x / rate)
            ' * 10000. Revision 0 reads BudgetApproved without conversion.
            If C_Valuta = 1001 Or IsNt(C_Valuta) Then
                sql += vbCrLf & " ( SELECT "
                If N_revisione = 0 Then
                    sql += vbCrLf & "  Sum( " & NomeBudget & ".BudgetApproved) AS Budget "
                Else
                    If N_revisione = 1 Then
                        sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised1 / " & Cambio_Progetto & "*10000 ) As budget  "
                    Else
                        If N_revisione = 2 Then
                            sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised2 / " & Cambio_Progetto & "*10000 ) As budget  "
                        Else
                            If N_revisione = 3 Then
                                sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised3 / " & Cambio_Progetto & "*10000 ) As budget  "
                            Else
                                If N_revisione = 4 Then
                                    sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised4 / " & Cambio_Progetto & "*10000 ) As budget  "
                                Else
                                    If N_revisione = 5 Then
                                        sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised5 / " & Cambio_Progetto & "*10000 ) As budget  "
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Else
                ' This branch restarts sql with the same prefix assigned above, then converts with
                ' x * 10000 / rate. Example: a rate of 1.25 stored as 12500 and a row of 1000 give
                ' 1000 * 10000 / 12500 = 800.
                sql = "UPDATE StampaSal  SET s_budgetapproved ="
                sql += vbCrLf & " ( SELECT "
                If N_revisione = 0 Then
                    sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetProposal *10000/ " & Cambio_Progetto & " ) as Budget "
                Else
                    If N_revisione = 1 Then
                        sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised1 *10000/ " & Cambio_Progetto & " ) as Budget "
                    Else
                        If N_revisione = 2 Then
                            sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised2 *10000/ " & Cambio_Progetto & " ) as Budget "
                        Else
                            If N_revisione = 3 Then
                                sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised3 *10000/ " & Cambio_Progetto & " ) as Budget "
                            Else
                                If N_revisione = 4 Then
                                    sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised4 *10000/ " & Cambio_Progetto & " ) as Budget "
                                Else
                                    If N_revisione = 5 Then
                                        sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised5 *10000/ " & Cambio_Progetto & " ) as Budget "
                                    Else
                                        sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetProposal *10000/ " & Cambio_Progetto & " ) as Budget "
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The SUM runs over every row of NomeBudget with no project filter, so the result covers
        ' whatever that table holds. There is no guard, so an empty table leaves NULL until the
        ' sweep.
        sql += vbCrLf & "  FROM " & NomeBudget & ")"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)

        ' budgetForfait uses exactly the column and conversion choice of s_budgetapproved, but
        ' only over budget rows whose idconto has no ContiForfait entry. The result is the budget
        ' total without the forfait accounts.
        sql = "UPDATE StampaSal  SET budgetForfait ="
        If C_Valuta = C_ValutaReport Then
            sql += vbCrLf & " ( SELECT "
            If N_revisione = 0 Then
                sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetProposal) as Budget "
            Else
                If N_revisione = 1 Then
                    sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised1) as Budget "
                Else
                    If N_revisione = 2 Then
                        sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised2) as Budget "
                    Else
                        If N_revisione = 3 Then
                            sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised3) as Budget "
                        Else
                            If N_revisione = 4 Then
                                sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised4) as Budget "
                            Else
                                If N_revisione = 5 Then
                                    sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised5) as Budget "
                                Else
                                    sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetProposal) as Budget "
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Else
            If C_Valuta = 1001 Or IsNt(C_Valuta) Then
                sql += vbCrLf & " ( SELECT "
                If N_revisione = 0 Then
                    sql += vbCrLf & "  Sum( " & NomeBudget & ".BudgetApproved) AS Budget "
                Else
                    If N_revisione = 1 Then
                        sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised1 / " & Cambio_Progetto & "*10000 ) As budget  "
                    Else
                        If N_revisione = 2 Then
                            sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised2 / " & Cambio_Progetto & "*10000 ) As budget  "
                        Else
                            If N_revisione = 3 Then
                                sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised3 / " & Cambio_Progetto & "*10000 ) As budget  "
                            Else
                                If N_revisione = 4 Then
                                    sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised4 / " & Cambio_Progetto & "*10000 ) As budget  "
                                Else
                                    If N_revisione = 5 Then
                                        sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised5 / " & Cambio_Progetto & "*10000 ) As budget  "
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                sql += vbCrLf & " ( SELECT "
                If N_revisione = 0 Then
                    sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetProposal *10000/ " & Cambio_Progetto & " ) as Budget "
                Else
                    If N_revisione = 1 Then
                        sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised1 *10000/ " & Cambio_Progetto & " ) as Budget "
                    Else
                        If N_revisione = 2 Then
                            sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised2 *10000/ " & Cambio_Progetto & " ) as Budget "
                        Else
                            If N_revisione = 3 Then
                                sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised3 *10000/ " & Cambio_Progetto & " ) as Budget "
                            Else
                                If N_revisione = 4 Then
                                    sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised4 *10000/ " & Cambio_Progetto & " ) as Budget "
                                Else
                                    If N_revisione = 5 Then
                                        sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetRevised5 *10000/ " & Cambio_Progetto & " ) as Budget "
                                    Else
                                        sql += vbCrLf & "  sum(" & NomeBudget & ".BudgetProposal *10000/ " & Cambio_Progetto & " ) as Budget "
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        sql += vbCrLf & "  FROM " & NomeBudget
        ' The NOT EXISTS correlates on NomeBudget.idconto, using the table name itself as
        ' qualifier because the budget table has no alias.
        sql += vbCrLf & "  where not exists (select idconto from contiforfait"
        sql += vbCrLf & "  where " & NomeBudget & ".idconto = contiforfait.idconto)"
        sql += vbCrLf & " )"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto

        cn.Execute(sql)
        ' This final safety net sets every figure that is still NULL to 0. It matters for the
        ' unguarded statements (SafeBalance, BankBalance, PQuotaPartners, s_budgetapproved,
        ' BudgetForfait). In SQL any arithmetic with NULL yields NULL, so the derived columns
        ' below would otherwise become NULL. The one-column form again lets a missing column fail
        ' alone.
        cn.Execute("UPDATE StampaSal SET Sent=0 where  idprogetto = " & C_Progetto & " and Sent IS NULL")

        cn.Execute("UPDATE StampaSal SET Ricevuto=0 where  idprogetto = " & C_Progetto & " and Ricevuto IS NULL")

        cn.Execute("UPDATE StampaSal SET SentNotEntered=0 where  idprogetto = " & C_Progetto & " and SentNotEntered IS NULL")

        cn.Execute("UPDATE StampaSal SET Speso=0 where  idprogetto = " & C_Progetto & " and Speso IS NULL")

        cn.Execute("UPDATE StampaSal SET FornitoriLoco=0 where  idprogetto = " & C_Progetto & " and FornitoriLoco IS NULL")

        cn.Execute("UPDATE StampaSal SET AltriDebiti=0 where  idprogetto = " & C_Progetto & " and AltriDebiti IS NULL")
        cn.Execute("UPDATE StampaSal SET Compensazioni=0 where  idprogetto = " & C_Progetto & " and Compensazioni IS NULL")
        cn.Execute("UPDATE StampaSal SET AltriDebitiF=0 where  idprogetto = " & C_Progetto & " and AltriDebitiF IS NULL")

        cn.Execute("UPDATE StampaSal SET ExpLoco=0 where  idprogetto = " & C_Progetto & " and ExpLoco IS NULL")

        cn.Execute("UPDATE StampaSal SET FornitoriItalia=0 where  idprogetto = " & C_Progetto & " and FornitoriItalia IS NULL")

        cn.Execute("UPDATE StampaSal SET FornitoriDebiti=0 where  idprogetto = " & C_Progetto & " and FornitoriDebiti IS NULL")

        cn.Execute("UPDATE StampaSal SET SpesoItalia=0 where  idprogetto = " & C_Progetto & " and SpesoItalia IS NULL")

        cn.Execute("UPDATE StampaSal SET SpesoLoco=0 where  idprogetto = " & C_Progetto & " and SpesoLoco IS NULL")

        cn.Execute("UPDATE StampaSal SET SpesoLocoCash=0 where  idprogetto = " & C_Progetto & " and SpesoLocoCash IS NULL")

        cn.Execute("UPDATE StampaSal SET SpesoLocoDeb=0 where  idprogetto = " & C_Progetto & " and SpesoLocoDeb IS NULL")

        cn.Execute("UPDATE StampaSal SET SpesoLocoOther=0 where  idprogetto = " & C_Progetto & " and SpesoLocoOther IS NULL")

        cn.Execute("UPDATE StampaSal SET OngLocoCash=0 where  idprogetto = " & C_Progetto & " and OngLocoCash IS NULL")

        cn.Execute("UPDATE StampaSal SET OngFornitoriLoco=0 where  idprogetto = " & C_Progetto & " and OngFornitoriLoco IS NULL")

        cn.Execute("UPDATE StampaSal SET ForLocoDaHQ=0 where  idprogetto = " & C_Progetto & " and ForLocoDaHQ IS NULL")

        cn.Execute("UPDATE StampaSal SET SaldoRicevuti=0 where  idprogetto = " & C_Progetto & " and SaldoRicevuti IS NULL")

        cn.Execute("UPDATE StampaSal SET RimborsiAOng=0 where  idprogetto = " & C_Progetto & " and RimborsiAOng IS NULL")

        cn.Execute("UPDATE StampaSal SET RimborsiRicevuti=0 where  idprogetto = " & C_Progetto & " and RimborsiRicevuti IS NULL")

        cn.Execute("UPDATE StampaSal SET LoanRec=0 where  idprogetto = " & C_Progetto & " and LoanRec IS NULL")

        cn.Execute("UPDATE StampaSal SET LoanSent=0 where  idprogetto = " & C_Progetto & " and LoanSent IS NULL")

        cn.Execute("UPDATE StampaSal SET BankBalance=0 where  idprogetto = " & C_Progetto & " and BankBalance IS NULL")

        cn.Execute("UPDATE StampaSal SET SafeBalance=0 where  idprogetto = " & C_Progetto & " and SafeBalance IS NULL")

        cn.Execute("UPDATE StampaSal SET UltimoReport=0 where  idprogetto = " & C_Progetto & " and UltimoReport IS NULL")

        cn.Execute("UPDATE StampaSal SET s_budgetapproved=0 where  idprogetto = " & C_Progetto & " and s_budgetapproved IS NULL")

        cn.Execute("UPDATE StampaSal SET S_contabilità=0 where  idprogetto = " & C_Progetto & " and S_contabilità IS NULL")

        cn.Execute("UPDATE StampaSal SET S_contabilitàEl=0 where  idprogetto = " & C_Progetto & " and S_contabilitàEl IS NULL")
        cn.Execute("UPDATE StampaSal SET BudgetForfait=0 where  idprogetto = " & C_Progetto & " and BudgetForfait IS NULL")
        cn.Execute("UPDATE StampaSal SET PQuotaOng=0 where  idprogetto = " & C_Progetto & " and PQuotaOng IS NULL")

        cn.Execute("UPDATE StampaSal SET PQuotaPartners=0 where  idprogetto = " & C_Progetto & " and PQuotaPartners IS NULL")

        cn.Execute("UPDATE StampaSal SET PForfait=0 where  idprogetto = " & C_Progetto & " and PForfait IS NULL")

        cn.Execute("UPDATE StampaSal SET QuotaOng=0 where  idprogetto = " & C_Progetto & " and QuotaOng IS NULL")

        cn.Execute("UPDATE StampaSal SET QuotaPartners=0 where  idprogetto = " & C_Progetto & " and QuotaPartners IS NULL")

        cn.Execute("UPDATE StampaSal SET QuotaOng1=0 where  idprogetto = " & C_Progetto & " and QuotaOng1 IS NULL")

        cn.Execute("UPDATE StampaSal SET QuotaPartners1=0 where  idprogetto = " & C_Progetto & " and QuotaPartners1 IS NULL")

        cn.Execute("UPDATE StampaSal SET Forfait=0 where  idprogetto = " & C_Progetto & " and Forfait IS NULL")

        cn.Execute("UPDATE StampaSal SET Forfait1=0 where  idprogetto = " & C_Progetto & " and Forfait1 IS NULL")

        cn.Execute("UPDATE StampaSal SET Introiti=0 where  idprogetto = " & C_Progetto & " and Introiti IS NULL")

        cn.Execute("UPDATE StampaSal SET DebitiSad=0 where  idprogetto = " & C_Progetto & " and DebitiSad IS NULL")



        ' DebitiSad comes from F_DebitoSad outside SQL and is written as a literal. Int rounds
        ' down, so 1234.56 is stored as 1234 and -10.5 as -11. This runs after the sweep, so a
        ' failed call leaves the 0 in place.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " DebitiSad= " & Int(F_DebitoSad(C_Progetto, 0))
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)

        ' The shares are percentages applied to amounts already in the row, rounded to two places,
        ' so they must run after the sums and the sweep. Example: s_budgetapproved 50,000 and
        ' PQuotaOng 20 give QuotaOng = 50,000 * 20 / 100 = 10,000.00.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " QuotaOng=Round(s_budgetapproved *PQuotaOng / 100, 2)"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto

        cn.Execute(sql)

        ' QuotaOng1 applies the same percentage to S_contabilitàEl instead of the budget. Example:
        ' 12,345.67 at 20 gives 2,469.134, rounded to 2,469.13.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " QuotaOng1=Round(S_contabilitàEl *PQuotaOng / 100, 2)"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto

        cn.Execute(sql)

        ' QuotaPartners and QuotaPartners1 mirror the two previous statements using
        ' PQuotaPartners, which holds the QuotaVal value written earlier.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " QuotaPartners=Round(s_budgetapproved *PQuotaPartners / 100, 2)"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto

        cn.Execute(sql)

        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " QuotaPartners1=Round(S_contabilitàEl *PQuotaPartners / 100, 2)"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto

        cn.Execute(sql)

        ' Forfait1 is Forfait scaled by PForfait percent. Example: 8,000 at 7 gives 560.00.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " Forfait1=Round(Forfait *PForfait / 100, 2)"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)
        sql = "UPDATE StampaSal SET"

        ' SaldoCash adds the two balances that the sweep has made non-NULL. Example: SafeBalance
        ' 1,200.00 and BankBalance 3,800.00 give 5,000.00.
        sql += vbCrLf & " SaldoCash=SafeBalance+BankBalance"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto

        cn.Execute(sql)

        ' SaldoRicevuti starts from Ricevuto, subtracts the spending and debt figures and adds
        ' Compensazioni. Example: Ricevuto 10,000, Speso 4,000, FornitoriLoco 1,000, ExpLoco 500,
        ' AltriDebiti 200, Compensazioni 300 and AltriDebitiF 100 give 10,000 - 4,000 - 1,000 -
        ' 500 - 200 + 300 - 100 = 4,500.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " SaldoRicevuti=Ricevuto - Speso - FornitoriLoco - ExpLoco- AltriDebiti+Compensazioni-AltriDebitiF"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto
        cn.Execute(sql)

        ' SaldoDisponibile reads the SaldoRicevuti just written, so these two statements must stay
        ' in this order. With the example above and FornitoriDebiti 700 it becomes 3,800.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " SaldoDisponibile=SaldoRicevuti -FornitoriDebiti"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto

        cn.Execute(sql)

        ' AtDisposal combines the income and loan figures. Example: Introiti 20,000, LoanRec 200,
        ' LoanSent 500, RimborsiAOng 1,000 and Compensazioni 300 give 20,000 + 200 - 500 - 1,000 +
        ' 300 = 19,000.
        sql = "UPDATE StampaSal SET"
        sql += vbCrLf & " AtDisposal=Introiti + LoanRec - LoanSent-RimborsiAOng+Compensazioni"
        sql += vbCrLf & " where  idprogetto = " & C_Progetto

        cn.Execute(sql)

        ' Exit Sub stops normal flow from falling into the handler below.
        Exit Sub
' errore only resumes at the statement after the one that failed. Errors are thus absorbed one
' statement at a time, and the caller never sees them.
errore:
        Resume Next
    End Sub
End Module
