' Runs a fixed sequence of SQL Server CREATE TABLE statements that set up budget, Buste, Cambi,
' cash-balance and Cespiti tables, plus a few others. Each statement is built into the shared Ssql
' string one column per line, then passed to cn_Synchro.Execute, after which Ssql is overwritten
' with the next table's text. A single error handler shows the error, passes the statement still
' held in Ssql to SalvaInTxtComando and carries on with the next table, so one failure does not
' stop the rest. No statement declares keys or references, so the tables do not depend on one
' another's creation order.
Partial Module CreaTabelle_14

    ''' <summary>
    ''' Takes no arguments and returns nothing; its only effects are the tables created through
    ''' cn_Synchro and whatever the handler records. Ssql and cn_Synchro are not declared here, so
    ''' this procedure overwrites the shared Ssql once per table. If cn_Synchro cannot execute,
    ''' every statement goes to the handler in turn. Running it a second time against the same
    ''' database makes every CREATE TABLE fail because the names already exist, and the handler
    ''' reports them one by one.
    ''' </summary>
    Private Sub Blocco2()
        ' Unstructured error handling covers the whole procedure: any run-time error, in practice
        ' one raised by an Execute call, jumps to ErrHandler instead of ending the procedure.
        On Error GoTo ErrHandler

        ' Every table follows the same pattern: the opening assignment sets Ssql fresh, discarding
        ' the previous table's text. Each later line appends a CRLF and one column, and a closing
        ' parenthesis ends the list. The line breaks are only whitespace to SQL Server, but they
        ' keep the text readable when the handler saves it.
        Ssql = "CREATE TABLE  BudgetPagamenti("
        ' Columns after the first begin with a leading comma, so a column is added or removed by
        ' editing only its own line; the first column must stay without a comma. IDENTITY(1,1)
        ' makes the server number rows 1, 2, 3 and so on, so inserts leave ID out unless identity
        ' insert is switched on.
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdDebito int NULL"
        Ssql += vbCrLf & " ,IdConto int NULL"
        ' NRrate is real, a four-byte approximate type holding about seven significant digits.
        Ssql += vbCrLf & " ,NRrate real NULL"
        ' RataNr is a smallint, so it holds whole numbers up to 32767.
        Ssql += vbCrLf & " ,RataNr smallint NULL"
        ' IdData and DataPagamento are smalldatetime, which keeps time only to the minute, so
        ' 10:15:40 is stored as 10:16. Its date range is narrower than datetime's, and values
        ' outside it fail on insert.
        Ssql += vbCrLf & " ,IdData smalldatetime NULL"
        Ssql += vbCrLf & " ,DataPagamento smalldatetime NULL"
        ' Decimal(18,2) keeps two fractional digits and up to 16 integer digits, so 1234.567 is
        ' stored as 1234.57.
        Ssql += vbCrLf & " ,ImportoPagamento Decimal (18,2) NULL "
        ' Nvarchar(Max) lets Note hold Unicode text well beyond the 4000-character limit of a
        ' sized nvarchar column.
        Ssql += vbCrLf & " ,Note Nvarchar(Max) NULL"
        Ssql += vbCrLf & " ,IDPagamento int NULL"
        Ssql += vbCrLf & " ,IDBanca int NULL"
        ' AliquotaIva is float, an approximate binary type, while the amounts around it are exact
        ' decimals; an expression mixing the two yields a float result.
        Ssql += vbCrLf & " ,AliquotaIva float   NULL"
        ' Pagato is a nullable bit, so a row can hold 1, 0 or NULL, and a test for Pagato = 0 does
        ' not match NULL rows.
        Ssql += vbCrLf & " ,Pagato bit NULL"
        Ssql += vbCrLf & " ,importopagato Decimal (18,2) NULL "
        Ssql += vbCrLf & " )"
        ' If Execute fails, control jumps to ErrHandler while Ssql still holds this statement, so
        ' the handler saves exactly the text that failed.
        cn_Synchro.Execute(Ssql)

        ' BudgetRiepilogo's Idprogetto is nullable and not unique, so nothing in the schema limits
        ' it to one row per value.
        Ssql = "CREATE TABLE  BudgetRiepilogo("
        Ssql += vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Idprogetto int NULL"
        ' NOT NULL with DEFAULT (0) means an INSERT that omits BudgetValuta stores 0 instead of
        ' failing, while an explicit NULL still fails.
        Ssql += vbCrLf & " ,BudgetValuta DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,BudgetEuro DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ' TassoCambio keeps six decimals, so 1.23456789 is stored as 1.234568. A row inserted
        ' without a rate gets 1, which leaves an amount unchanged whether it is multiplied or
        ' divided.
        Ssql += vbCrLf & " ,TassoCambio decimal (18,6)  NOT NULL  DEFAULT (1)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' The table name contains the accented letter à, which SQL Server accepts in a regular
        ' identifier, so queries must spell it with the same character. The table holds 12
        ' numbered groups of Unita, Prezzo, Budget and PercLoco, 48 columns in all.
        Ssql = "CREATE TABLE  BudgetsAttività("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdConto int NULL"
        ' IdContatto is NOT NULL with default 0, unlike the nullable IdConto above, so a filter
        ' for rows without a contact must match 0, not NULL.
        Ssql += vbCrLf & " ,IdContatto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Descrizione nvarchar (250)  NULL"
        Ssql += vbCrLf & " ,UnitaMisura nvarchar (20)  NULL"
        ' Group 1 of 12: each group repeats Unita, Prezzo, Budget and PercLoco with the same
        ' number suffix and type. Budget is stored on its own, and nothing in the schema keeps it
        ' equal to Unita times Prezzo.
        Ssql += vbCrLf & " ,Unita1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Prezzo1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        ' PercLoco defaults to 100 rather than 0, so a row inserted without these values starts at
        ' 100 in all 12 groups.
        Ssql += vbCrLf & " ,PercLoco1 Decimal (18,2) NOT NULL   DEFAULT (100)"
        Ssql += vbCrLf & " ,Unita2 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Prezzo2 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget2 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,PercLoco2 Decimal (18,2) NOT NULL   DEFAULT (100)"
        Ssql += vbCrLf & " ,Unita3 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Prezzo3 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget3 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,PercLoco3 Decimal (18,2) NOT NULL   DEFAULT (100)"
        Ssql += vbCrLf & " ,Unita4 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Prezzo4 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget4 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,PercLoco4 Decimal (18,2) NOT NULL   DEFAULT (100)"
        Ssql += vbCrLf & " ,Unita5 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Prezzo5 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget5 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,PercLoco5 Decimal (18,2) NOT NULL   DEFAULT (100)"
        Ssql += vbCrLf & " ,Unita6 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Prezzo6 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget6 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,PercLoco6 Decimal (18,2) NOT NULL   DEFAULT (100)"
        Ssql += vbCrLf & " ,Unita7 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Prezzo7 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget7 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,PercLoco7 Decimal (18,2) NOT NULL   DEFAULT (100)"
        Ssql += vbCrLf & " ,Unita8 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Prezzo8 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget8 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,PercLoco8 Decimal (18,2) NOT NULL   DEFAULT (100)"
        Ssql += vbCrLf & " ,Unita9 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Prezzo9 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget9 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,PercLoco9 Decimal (18,2) NOT NULL   DEFAULT (100)"
        Ssql += vbCrLf & " ,Unita10 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Prezzo10 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget10 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,PercLoco10 Decimal (18,2) NOT NULL   DEFAULT (100)"
        Ssql += vbCrLf & " ,Unita11 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Prezzo11 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget11 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,PercLoco11 Decimal (18,2) NOT NULL   DEFAULT (100)"
        Ssql += vbCrLf & " ,Unita12 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Prezzo12 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget12 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,PercLoco12 Decimal (18,2) NOT NULL   DEFAULT (100)"
        Ssql += vbCrLf & " ,Idtipo int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' BudgetsCoFinanziati declares IdConto NOT NULL with default 0, unlike most tables in this
        ' procedure, where IdConto is nullable.
        Ssql = "CREATE TABLE  BudgetsCoFinanziati("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,IdContatto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdConto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,ContoReport nvarchar (40)  NULL"
        ' Nothing here ties BudgetTotale, Perc and BudgetDonor to each other or to the sum of
        ' Budget1 through Budget12; all of them start at 0 when omitted.
        Ssql += vbCrLf & " ,BudgetTotale Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Perc Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,BudgetDonor Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget2 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget3 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget4 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget5 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget6 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget7 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget8 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget9 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget10 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget11 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget12 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' BudgetsCoFinanziatori holds only a project, a contact and Perc; Perc is Decimal(18,2),
        ' so 33.333 is stored as 33.33.
        Ssql = "CREATE TABLE  BudgetsCoFinanziatori("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,IdContatto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Perc Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' BudgetsMae and BudgetsMaeQuote below begin with the same eleven columns, IdAutonumber
        ' through Variazioni, with identical names, types, defaults and order.
        Ssql = "CREATE TABLE  BudgetsMae("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,DataInizio smalldatetime NULL"
        Ssql += vbCrLf & " ,DataFine smalldatetime NULL"
        Ssql += vbCrLf & " ,Interim int NULL"
        ' ResiduoImpegnato here is a bit, while ResiduoImpegnato1 further down is a Decimal(18,2)
        ' amount; the two names differ only by the suffix.
        Ssql += vbCrLf & " ,ResiduoImpegnato bit NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdConto int NULL"
        Ssql += vbCrLf & " ,BudgetItem nvarchar (40)  NULL"
        Ssql += vbCrLf & " ,NomeConto nvarchar (100)  NULL"
        Ssql += vbCrLf & " ,BudgetTotale Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Compensazioni Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,CostoTotale Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,CostoMae Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,OngMonetario Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,OngValorizzato Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Terzi Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Altri Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,CostoTotaleLoco Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,CostoTotaleNonLoco Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,ImportoAmmissibile Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,ImportoNonAmmissibile Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,ResiduoAttivo Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,ResiduoImpegnato1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,SpeseAnticipate Decimal (18,2) NOT NULL   DEFAULT (0)"
        ' QuotaTerzi, QuotaOng and QuotaAltri are decimal(5,2), so they hold at most 999.99, and
        ' storing 1000 raises an arithmetic overflow error. They are nullable, unlike QuotaOngV,
        ' which is Decimal(18,2) NOT NULL default 0.
        Ssql += vbCrLf & " ,QuotaTerzi decimal (5,2)  NULL"
        Ssql += vbCrLf & " ,QuotaOng decimal (5,2)  NULL"
        Ssql += vbCrLf & " ,QuotaAltri decimal (5,2)  NULL"
        Ssql += vbCrLf & " ,QuotaOngV Decimal (18,2) NOT NULL   DEFAULT (0)"
        ' From CostoTotaleCash to IdValuta the columns are nullable with no default, so rows
        ' inserted without them hold NULL. Adding such a NULL column to another value yields NULL.
        Ssql += vbCrLf & " ,CostoTotaleCash Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,CostoTotaleRipartito DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,CostoTotaleADebito DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,IdContatto int NULL"
        Ssql += vbCrLf & " ,CostoFornitori DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,FornitoriPrecedente DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,FornitoriIncrementi DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,FornitoriDecrementi DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,FornitoriSaldo DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,BudgetDisponibile Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' After the eleven columns shared with BudgetsMae come twelve numbered groups of six:
        ' Budget, Variazioni, QuotaPL, QuotaOng, QuotaOngV and QuotaAltri. That makes 72 columns,
        ' every one NOT NULL default 0.
        Ssql = "CREATE TABLE  BudgetsMaeQuote("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,DataInizio smalldatetime NULL"
        Ssql += vbCrLf & " ,DataFine smalldatetime NULL"
        Ssql += vbCrLf & " ,Interim int NULL"
        Ssql += vbCrLf & " ,ResiduoImpegnato bit NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdConto int NULL"
        Ssql += vbCrLf & " ,BudgetItem nvarchar (40)  NULL"
        Ssql += vbCrLf & " ,NomeConto nvarchar (100)  NULL"
        Ssql += vbCrLf & " ,BudgetTotale Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni Decimal (18,2) NOT NULL   DEFAULT (0)"
        ' Group 1 of 12. QuotaOng1 and its siblings are Decimal(18,2) NOT NULL, unlike the
        ' nullable decimal(5,2) QuotaOng in BudgetsMae.
        Ssql += vbCrLf & " ,Budget1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaPL1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOng1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOngV1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaAltri1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget2 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni2 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaPL2 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOng2 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOngV2 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaAltri2 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget3 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni3 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaPL3 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOng3 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOngV3 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaAltri3 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget4 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni4 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaPL4 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOng4 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOngV4 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaAltri4 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget5 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni5 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaPL5 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOng5 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOngV5 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaAltri5 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget6 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni6 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaPL6 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOng6 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOngV6 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaAltri6 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget7 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni7 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaPL7 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOng7 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOngV7 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaAltri7 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget8 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni8 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaPL8 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOng8 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOngV8 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaAltri8 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget9 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni9 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaPL9 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOng9 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOngV9 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaAltri9 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget10 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni10 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaPL10 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOng10 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOngV10 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaAltri10 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget11 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni11 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaPL11 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOng11 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOngV11 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaAltri11 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Budget12 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Variazioni12 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaPL12 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOng12 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaOngV12 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,QuotaAltri12 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' BudgetVenditeIncassi has exactly the fourteen columns of BudgetPagamenti, with the same
        ' names, types and order. That includes ImportoPagamento and importopagato, which are two
        ' separate columns.
        Ssql = "CREATE TABLE  BudgetVenditeIncassi("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdDebito int NULL"
        Ssql += vbCrLf & " ,IdConto int NULL"
        Ssql += vbCrLf & " ,NRrate real NULL"
        Ssql += vbCrLf & " ,RataNr smallint NULL"
        Ssql += vbCrLf & " ,IdData smalldatetime NULL"
        Ssql += vbCrLf & " ,DataPagamento smalldatetime NULL"
        Ssql += vbCrLf & " ,ImportoPagamento Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,Note Nvarchar(Max) NULL"
        Ssql += vbCrLf & " ,IDPagamento int NULL"
        Ssql += vbCrLf & " ,IDBanca int NULL"
        Ssql += vbCrLf & " ,AliquotaIva float   NULL"
        Ssql += vbCrLf & " ,Pagato bit NULL"
        Ssql += vbCrLf & " ,importopagato Decimal (18,2) NULL "
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' In BudgetVenditeMensili the identity column is named IDDebito, while in BudgetPagamenti
        ' and BudgetVenditeIncassi a column of that name is a plain nullable int. This table adds
        ' IdBudget, has no IdData, Pagato or importopagato, and places AliquotaIva before
        ' IDPagamento.
        Ssql = "CREATE TABLE  BudgetVenditeMensili("
        Ssql += vbCrLf & " IDDebito int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdBudget int NULL"
        Ssql += vbCrLf & " ,IdConto int NULL"
        Ssql += vbCrLf & " ,NRrate real NULL"
        Ssql += vbCrLf & " ,RataNr smallint NULL"
        Ssql += vbCrLf & " ,DataPagamento smalldatetime NULL"
        Ssql += vbCrLf & " ,ImportoPagamento Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,Note Nvarchar(Max) NULL"
        Ssql += vbCrLf & " ,AliquotaIva float   NULL"
        Ssql += vbCrLf & " ,IDPagamento int NULL"
        Ssql += vbCrLf & " ,IDBanca int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' The identity column id is declared in the middle of the list; its position affects only
        ' the column order seen by SELECT * and positional inserts, not the numbering. IdBusta is
        ' nullable with no default.
        Ssql = "CREATE TABLE  bustedettaglio ("
        Ssql += vbCrLf & " IdBusta int NULL"
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,IDConto int NULL"
        Ssql += vbCrLf & " ,PercentualeProgetto Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,ImportoDepositi Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,ImportoPrelievi Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,EuroDepositi Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,EuroPrelievi Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,Description nvarchar (60)  NULL"
        Ssql += vbCrLf & " ,Ref_Nr nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,DataReport datetime NULL"
        Ssql += vbCrLf & " ,id int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " ,IDConto1 int NULL"
        ' IdProgettoAdmin is the only NOT NULL column in this table besides id, and it defaults to
        ' 0 when omitted.
        Ssql += vbCrLf & " ,IdProgettoAdmin int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' ImportoDare and ImportoAvere are both NOT NULL default 0, so a row that writes only one
        ' of them stores 0 in the other rather than NULL.
        Ssql = "CREATE TABLE  BustePagaIrpef("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,idbusta int NULL"
        Ssql += vbCrLf & " ,idConto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,ImportoDare DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,ImportoAvere DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Comodoautonumbersede int NULL"
        Ssql += vbCrLf & " ,idsedelocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Every column in this table except Descrizione is NOT NULL. An insert that gives only
        ' Descrizione gets the next identity number and zeros in the five id columns.
        Ssql = "CREATE TABLE  BustePagaLocoLocalCharges("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,idConto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,idSede int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,idStato int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,idSedeLocale int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Comodoautonumbersede int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' This statement writes Default 0 without parentheses and IDENTITY before NOT NULL; SQL
        ' Server treats both the same as the layout of the other tables.
        Ssql = "CREATE TABLE BustePaga2024 ("
        Ssql += vbCrLf & " IDTransazione int  IDENTITY(1,1) NOT NULL"
        Ssql += vbCrLf & ", NumeroTransazione int NULL"
        Ssql += vbCrLf & ", IdSede int NULL"
        Ssql += vbCrLf & ", IdProg int NULL"
        Ssql += vbCrLf & ", IdTipoR int NULL"
        Ssql += vbCrLf & ", IdStato Int Null"
        Ssql += vbCrLf & ", Ordine int NULL"
        Ssql += vbCrLf & ", DataTransazione smalldatetime NULL"
        Ssql += vbCrLf & ", DataReport smalldatetime NULL"
        Ssql += vbCrLf & ", DataFattura smalldatetime NULL"
        Ssql += vbCrLf & ", IDConto int NULL"
        Ssql += vbCrLf & ", IDContoCp int NULL"
        Ssql += vbCrLf & ", IdProgetto int NULL"
        Ssql += vbCrLf & ", IDContatto int NULL"
        Ssql += vbCrLf & ", IdProgettoRendiconto int NULL"
        Ssql += vbCrLf & ", Badge nvarchar(20) NULL"
        Ssql += vbCrLf & ", IdValuta int NULL"
        Ssql += vbCrLf & ", idGruppo int NULL"
        Ssql += vbCrLf & ", IdSedeCompetenza int NULL"
        Ssql += vbCrLf & ", idSedeAmm int NULL"
        Ssql += vbCrLf & ", idPagamento int NULL"
        Ssql += vbCrLf & ", Description nvarchar(255) NULL"
        Ssql += vbCrLf & ", Ref_Nr nvarchar(255) NULL"
        ' The four Importo and Euro amount columns are NOT NULL default 0, while Dare, Avere and
        ' Differenza below are nullable with no default. Nothing in the schema computes Differenza
        ' from Dare and Avere.
        Ssql += vbCrLf & ", ImportoDepositi decimal(18, 2) NOT NULL Default 0"
        Ssql += vbCrLf & ", ImportoPrelievi decimal(18, 2) NOT NULL Default 0"
        Ssql += vbCrLf & ", EuroDepositi decimal(18, 2) NOT NULL Default 0"
        Ssql += vbCrLf & ", EuroPrelievi decimal(18, 2) NOT NULL Default 0"
        ' PercOneri is decimal(18,10), with ten fractional digits and at most eight integer
        ' digits. So 0.12345678901 is stored as 0.1234567890, and 100000000 overflows.
        Ssql += vbCrLf & ", PercOneri decimal(18, 10) NOT NULL Default 0"
        Ssql += vbCrLf & ", Dare decimal(18, 2) NULL"
        Ssql += vbCrLf & ", Avere decimal(18, 2) NULL"
        Ssql += vbCrLf & ", Differenza decimal(18, 2) NULL"
        ' TassoCambio here keeps only two decimals, unlike the decimal(18,6) rates elsewhere in
        ' this procedure, so 1.0987 is stored as 1.10.
        Ssql += vbCrLf & ", TassoCambio decimal(18, 2) NULL"
        Ssql += vbCrLf & ", Spunta smallint NULL"
        Ssql += vbCrLf & ", Correzione smallint NULL"
        Ssql += vbCrLf & ", Definito smallint NULL"
        ' QuotaOng and Seleziona are bit NOT NULL default 0, so they are always 0 or 1, never
        ' NULL. Spunta, Correzione and Definito above are nullable smallint instead.
        Ssql += vbCrLf & ", QuotaOng Bit Not Null Default 0"
        Ssql += vbCrLf & ", NrRes INT NULL"
        ' Quantita is Decimal(12,2), which allows at most ten integer digits, a narrower range
        ' than Prezzo's Decimal(18,2).
        Ssql += vbCrLf & ", Quantita Decimal(12, 2) NULL"
        Ssql += vbCrLf & ", Prezzo Decimal(18, 2) NULL"
        Ssql += vbCrLf & ", NrPr nvarchar(20) NULL"
        Ssql += vbCrLf & ", Seleziona Bit Not Null Default 0"
        Ssql += vbCrLf & ", Acconti Decimal(18,2)  Null "
        Ssql += vbCrLf & ", Pagamento Decimal(18,2)  Null "
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' The leading space before CREATE is ignored by SQL Server. QuotaOng is declared exactly
        ' as in BustePaga2024, and every other column except Id is a nullable int or text.
        Ssql = " CREATE TABLE BustePagaStd2024 ("
        Ssql += vbCrLf & " Id int  IDENTITY(1, 1) NOT NULL"
        Ssql += vbCrLf & " ,  IdHq Int Null"
        Ssql += vbCrLf & " ,  IdTipoAnagrafica Int Null"
        Ssql += vbCrLf & " ,  IdContoD Int Null"
        Ssql += vbCrLf & " ,  IdGruppoD Int Null"
        Ssql += vbCrLf & " ,  IdContoA Int Null"
        Ssql += vbCrLf & " ,  Description Nvarchar(60) Null"
        Ssql += vbCrLf & " ,  QuotaOng Bit Not Null Default 0"
        Ssql += vbCrLf & " ,  IdStato Int Null"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Every column besides id is nullable with no default. IdOrdineStampa is not unique, so
        ' rows sorted by it alone come back in no guaranteed order when values tie.
        Ssql = "CREATE TABLE  BustePagaStandard("
        Ssql += vbCrLf & " id int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,TipoConto nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,descrizione nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,ComboBox nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,IdConto int NULL"
        Ssql += vbCrLf & " ,conto nvarchar (40)  NULL"
        Ssql += vbCrLf & " ,descrizioneconto nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,dare DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,avere DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,CampoStampa nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,IdOrdineStampa int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' vbTab only adds whitespace, so this statement parses the same way as the others despite
        ' its layout. Sel is a nullable bit and can hold 1, 0 or NULL.
        Ssql = "CREATE TABLE  TabellaContiSpesoSede ("
        Ssql += vbCrLf & vbTab & " id   int  IDENTITY(1,1) NOT NULL"
        Ssql += vbCrLf & "," & vbTab & " idConto   int  NULL"
        Ssql += vbCrLf & "," & vbTab & " Sel   bit  NULL"
        Ssql += vbCrLf & ") "
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  bustetabellacontiutili("
        ' ID here is a plain nullable int without IDENTITY, so the server assigns nothing; any
        ' value must come from the insert, and duplicates and NULLs are accepted.
        Ssql += vbCrLf & " ID int NULL"
        Ssql += vbCrLf & " ,Description nvarchar (250)  NULL"
        Ssql += vbCrLf & " ,IDConto int NULL"
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " ,IDConto1 int NULL"
        ' Tasso is Decimal(18,2) and holds two decimals, so 12.345 is stored as 12.35.
        Ssql += vbCrLf & " ,Tasso Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,IdPagamento int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' IdBustaPaga is the identity column; IdBusta further down is a separate nullable int with
        ' no default.
        Ssql = "CREATE TABLE  bustetesta("
        Ssql += vbCrLf & " IdBustaPaga int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IDContatto int NULL"
        ' Debito_Credito and Debito_CreditoConguaglio are nvarchar(7), so a longer string fails on
        ' insert with a truncation error under default settings.
        Ssql += vbCrLf & " ,Debito_Credito nvarchar (7)  NULL"
        Ssql += vbCrLf & " ,DataBusta datetime NULL"
        Ssql += vbCrLf & " ,DataPagamento datetime NULL"
        Ssql += vbCrLf & " ,IdSede int NULL"
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,NumeroTransazione int NULL"
        ' The float columns from InpsDipendente to AddComunale are approximate, so a value such as
        ' 0.1 is not held exactly. ArrPrecedente, ArrAttuale and the Oneri columns below are exact
        ' decimals.
        Ssql += vbCrLf & " ,InpsDipendente float   NULL"
        Ssql += vbCrLf & " ,InailDipendente float   NULL"
        Ssql += vbCrLf & " ,InpsDatore float   NULL"
        Ssql += vbCrLf & " ,InailDatore float   NULL"
        Ssql += vbCrLf & " ,DetrazioneIrpef float   NULL"
        Ssql += vbCrLf & " ,ConguaglioIrpef float   NULL"
        Ssql += vbCrLf & " ,Debito_CreditoConguaglio nvarchar (7)  NULL"
        Ssql += vbCrLf & " ,IrpefLorda float   NULL"
        Ssql += vbCrLf & " ,AltreTrattenute float   NULL"
        Ssql += vbCrLf & " ,Acconti float   NULL"
        Ssql += vbCrLf & " ,IdBusta int NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,DataReport datetime NULL"
        Ssql += vbCrLf & " ,AccontiPagamenti float   NULL"
        Ssql += vbCrLf & " ,Donazione float   NULL"
        Ssql += vbCrLf & " ,NettoInBusta float   NULL"
        Ssql += vbCrLf & " ,IrpefNetta float   NULL"
        Ssql += vbCrLf & " ,AddRegionale float   NULL"
        Ssql += vbCrLf & " ,AddComunale float   NULL"
        Ssql += vbCrLf & " ,ArrPrecedente Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,ArrAttuale Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,IdSedeAmm int NULL"
        ' Oneri0 to Oneri4 and OneriOng0 to OneriOng4 are numbered from 0, not from 1 like the
        ' groups in the budget tables, and all are NOT NULL default 0.
        Ssql += vbCrLf & " ,Oneri0 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Oneri1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Oneri2 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Oneri3 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,Oneri4 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,OneriOng0 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,OneriOng1 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,OneriOng2 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,OneriOng3 Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql += vbCrLf & " ,OneriOng4 Decimal (18,2) NOT NULL   DEFAULT (0)"
        ' The last four columns are again nullable Decimal(18,2) with no default, so AlInps and
        ' AlInail keep two decimals; 9.195 is stored as 9.20.
        Ssql += vbCrLf & " ,ImponibileInps DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,ImponibileInail DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,AlInps DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,AlInail DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' This table has ImportoPrelievi and EuroPrelievi but no Depositi columns, unlike
        ' bustedettaglio. Its identity column id again sits in the middle of the list.
        Ssql = "CREATE TABLE  BusteTestaPagamento("
        Ssql += vbCrLf & " IdBusta int NULL"
        Ssql += vbCrLf & " ,IDConto int NULL"
        Ssql += vbCrLf & " ,IDgruppo int NULL"
        Ssql += vbCrLf & " ,ImportoPrelievi Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,EuroPrelievi Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,Description nvarchar (60)  NULL"
        Ssql += vbCrLf & " ,Ref_Nr nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,DataReport datetime NULL"
        Ssql += vbCrLf & " ,id int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " ,numerotransazione int NULL"
        Ssql += vbCrLf & " ,idValuta int NULL"
        Ssql += vbCrLf & " ,idprogettorendiconto int NULL"
        Ssql += vbCrLf & " ,Datapagamento datetime NULL"
        Ssql += vbCrLf & " ,idsede int NULL"
        Ssql += vbCrLf & " ,IdSedeAmm int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' The six amount columns are nullable with no default, so an expression such as
        ' ImportoForfait + ImportoNote is NULL for any row where either was not written, unless it
        ' is wrapped in ISNULL or COALESCE.
        Ssql = "CREATE TABLE  CalcoloForfait("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,DataTransazione datetime NULL"
        Ssql += vbCrLf & " ,idProgetto int NULL"
        Ssql += vbCrLf & " ,idconto int NULL"
        Ssql += vbCrLf & " ,TitoloBreve nvarchar (30)  NULL"
        Ssql += vbCrLf & " ,ImportoRecuperoSpese Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,ImportoSpeso Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,ImportoForfaitRegistrato Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,ImportoForfait Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,ImportoNote Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,ImportoNoteDaEmmettere Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,Nomeconto nvarchar (60)  NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Every rate table from here on except CambiWhat stores an Inizio/Fine period per row.
        ' Nothing in the schema stops two rows for the same currency from overlapping, or Fine
        ' from falling before Inizio.
        Ssql = "CREATE TABLE  cambi("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,Inizio datetime NULL"
        Ssql += vbCrLf & " ,Fine datetime NULL"
        ' Tasso and TassoCalcolato in cambi are float, which holds rates as approximate binary
        ' values, whereas CambiFissi and CambiUn use decimal(18,6).
        Ssql += vbCrLf & " ,Tasso float   NULL"
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,IdSede int NULL"
        Ssql += vbCrLf & " ,TassoCalcolato float   NULL"
        ' cambi is the only rate table with ComodoAutoNumber in addition to ComodoAutoNumberSede.
        Ssql += vbCrLf & " ,ComodoAutoNumber int NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' CambiWhat holds two nullable ints, IDEuro and ID, beside the identity column IDNum. It
        ' also has five nvarchar(50) columns named IT, EN, ES, PO and FR, and longer text fails on
        ' insert.
        Ssql = " Create Table CambiWhat ("
        Ssql += vbCrLf & " IDNum int IDENTITY(1,1) NOT NULL"
        Ssql += vbCrLf & " , IDEuro Int Null "
        Ssql += vbCrLf & " , ID Int Null "
        Ssql += vbCrLf & " , IT Nvarchar(50) NULL"
        Ssql += vbCrLf & " , EN Nvarchar(50) NULL"
        Ssql += vbCrLf & " , ES Nvarchar(50) NULL"
        Ssql += vbCrLf & " , PO Nvarchar(50) NULL"
        Ssql += vbCrLf & " , FR Nvarchar(50) NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' CambiDiretti has the same columns as cambi, in the same order, except ComodoAutoNumber.
        Ssql = "CREATE TABLE  CambiDiretti("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,Inizio datetime NULL"
        Ssql += vbCrLf & " ,Fine datetime NULL"
        Ssql += vbCrLf & " ,Tasso float   NULL"
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,IdSede int NULL"
        Ssql += vbCrLf & " ,TassoCalcolato float   NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' CambiFissi uses smalldatetime for its period and decimal(18,6) for its rates, so
        ' 1.23456789 becomes 1.234568. A row inserted without IdProgetto gets 0, not NULL.
        Ssql = "CREATE TABLE  CambiFissi("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,Inizio smalldatetime NULL"
        Ssql += vbCrLf & " ,Fine smalldatetime NULL"
        Ssql += vbCrLf & " ,Tasso decimal (18,6)  NULL"
        Ssql += vbCrLf & " ,IdProgetto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdSede int NULL"
        ' TassoCalcolato is NOT NULL default 0 here, so a row inserted without it reads 0, and
        ' dividing by that value raises a divide-by-zero error in SQL Server.
        Ssql += vbCrLf & " ,TassoCalcolato decimal (18,6)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " ,IdValutaReport int NULL"
        ' Dividi is a nullable bit with no default here, whereas in CambiaDiretto below it is NOT
        ' NULL default 1.
        Ssql += vbCrLf & " ,Dividi bit NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' CambiInfoEuro identifies the currency by the text IsoValuta, up to ten characters,
        ' rather than an int IdValuta. Its ComodoAutoNumberSede and idsedelocale columns are
        ' Decimal(18,2), not int.
        Ssql = "CREATE TABLE  CambiInfoEuro("
        Ssql += vbCrLf & " idAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IsoValuta nvarchar (10)  NULL"
        Ssql += vbCrLf & " ,Inizio datetime NULL"
        Ssql += vbCrLf & " ,Fine datetime NULL"
        Ssql += vbCrLf & " ,Tasso float   NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,idsedelocale Decimal (18,2) NULL "
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  cambistati("
        ' ID in cambistati is NOT NULL without IDENTITY, so every insert must supply it, and with
        ' no key declared, two rows may share an ID.
        Ssql += vbCrLf & " ID int NOT NULL "
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,Inizio smalldatetime NULL"
        Ssql += vbCrLf & " ,Fine smalldatetime NULL"
        Ssql += vbCrLf & " ,Tasso float   NULL"
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,IdSede int NULL"
        Ssql += vbCrLf & " ,TassoCalcolato float   NULL"
        Ssql += vbCrLf & " ,ComodoAutonumberSede int NULL"
        Ssql += vbCrLf & " ,IdSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  CambiUic("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IsoValuta nvarchar (10)  NULL"
        Ssql += vbCrLf & " ,Inizio datetime NULL"
        Ssql += vbCrLf & " ,Fine datetime NULL"
        ' Tasso in CambiUic is Decimal(18,4) NOT NULL default 1, so 1.23456 is stored as 1.2346,
        ' and a row inserted without a rate gets 1.
        Ssql += vbCrLf & " ,Tasso Decimal (18,4) NOT NULL   DEFAULT (1)"
        ' IdValuta here is nvarchar(5), while the other rate tables declare it int. Comparing it
        ' with an int column makes SQL Server convert the text to int, and that conversion fails
        ' on any value that is not a number.
        Ssql += vbCrLf & " ,IdValuta nvarchar (5)  NULL"
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,IdSede int NULL"
        Ssql += vbCrLf & " ,TassoCalcolato float NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' CambiUn carries both IsoValuta text of up to five characters and an int IdValuta. Like
        ' CambiFissi, it uses decimal(18,6) rates and IdProgetto NOT NULL default 0.
        Ssql = "CREATE TABLE  CambiUn("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IsoValuta nvarchar (5)  NULL"
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,Inizio smalldatetime NULL"
        Ssql += vbCrLf & " ,Fine smalldatetime NULL"
        Ssql += vbCrLf & " ,Tasso decimal (18,6)  NULL"
        Ssql += vbCrLf & " ,IdProgetto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdSede int NULL"
        Ssql += vbCrLf & " ,TassoCalcolato decimal (18,6)  NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' CambiaDiretto has two sets of currency columns, one plain and one with the R suffix,
        ' each as ISO text and as int id, all nullable. IdProgetto is NOT NULL default 0.
        Ssql = "CREATE TABLE  CambiaDiretto("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdProgetto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Inizio smalldatetime NULL"
        Ssql += vbCrLf & " ,Fine smalldatetime NULL"
        Ssql += vbCrLf & " ,IsoValuta nvarchar (10)  NULL"
        Ssql += vbCrLf & " ,IsoValutaR nvarchar (10)  NULL"
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,IdValutaR int NULL"
        Ssql += vbCrLf & " ,Tasso decimal (18,6)  NULL"
        ' TassoBase is NOT NULL default 0 while Tasso is nullable, so a row inserted with neither
        ' rate holds 0 and NULL respectively.
        Ssql += vbCrLf & " ,TassoBase decimal (18,6)  NOT NULL  DEFAULT (0)"
        ' Dividi is NOT NULL with default 1, so rows inserted without it get 1.
        Ssql += vbCrLf & " ,Dividi bit Not NULL  DEFAULT (1)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' The column Date shares its name with a SQL Server type but is not a reserved keyword, so
        ' it needs no brackets. The identity IdAutoNumber sits in the middle of the list.
        Ssql = "CREATE TABLE  cashbalance("
        Ssql += vbCrLf & " Date datetime NULL"
        Ssql += vbCrLf & " ,Description nvarchar (25)  NULL"
        ' Bank, Cash, CashOnField and Suspenses are int, so they hold whole numbers only, and a
        ' value such as 10.75 loses its fraction on conversion.
        Ssql += vbCrLf & " ,Bank int NULL"
        Ssql += vbCrLf & " ,Cash int NULL"
        Ssql += vbCrLf & " ,CashOnField int NULL"
        Ssql += vbCrLf & " ,Suspenses int NULL"
        Ssql += vbCrLf & " ,IdSede int NULL"
        Ssql += vbCrLf & " ,IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " ,Idprogetto int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' IdCespite is a nullable int separate from the identity IDAutonumber. The amount columns
        ' use numeric(19,2), the same type family as decimal, with 17 digits before the decimal
        ' point, one more than Decimal(18,2), at the same nine bytes of storage.
        Ssql = "CREATE TABLE  Cespiti ("
        Ssql += vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdCespite int NULL"
        Ssql += vbCrLf & " ,NumeroTransazione int NULL"
        Ssql += vbCrLf & " ,IdSede int NULL"
        Ssql += vbCrLf & " ,IdOrigine int NULL"
        Ssql += vbCrLf & " ,IdField int NULL"
        Ssql += vbCrLf & " ,DataInizioProcedura smalldatetime NULL"
        Ssql += vbCrLf & " ,DataAcquisto smalldatetime NULL"
        Ssql += vbCrLf & " ,DataInstallazione smalldatetime NULL"
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,IDConto int NULL"
        Ssql += vbCrLf & " ,IDContatto int NULL"
        Ssql += vbCrLf & " ,Marca nvarchar (60)  NULL"
        Ssql += vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,PrezzoUnitario numeric (19,2)  NULL"
        ' The column name Quantità contains an accented letter, so queries must spell it with the
        ' same character, as with the BudgetsAttività table name.
        Ssql += vbCrLf & " ,Quantità numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,QuotaAmm numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,QuotaAmmAcc numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,Importo numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,Euro numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,IDFondo int NULL"
        Ssql += vbCrLf & " ,DataTransazione smalldatetime NULL"
        ' NumeroFattura is limited to 15 characters and Titolo to 60; longer text fails on insert
        ' under default settings.
        Ssql += vbCrLf & " ,NumeroFattura nvarchar (15)  NULL"
        Ssql += vbCrLf & " ,Titolo nvarchar (60)  NULL"
        Ssql += vbCrLf & " ,IDCondizioni int NULL"
        Ssql += vbCrLf & " ,IDCQuota int NULL"
        Ssql += vbCrLf & " ,IdSedeCompetenza int NULL"
        Ssql += vbCrLf & " ,IdSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' CespitiAmmortamenti repeats IdCespite, NumeroTransazione, IdSede, IdProgetto, IDConto,
        ' IDCondizioni, IdValuta, Importo, Euro and IDCQuota from Cespiti with the same types, and
        ' adds a DataInizio/DataFine period. No constraint links IdCespite to Cespiti.
        Ssql = "CREATE TABLE  CespitiAmmortamenti("
        Ssql += vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdCespite int NULL"
        Ssql += vbCrLf & " ,NumeroTransazione int NULL"
        Ssql += vbCrLf & " ,IdSede int NULL"
        Ssql += vbCrLf & " ,DataInizio smalldatetime NULL"
        Ssql += vbCrLf & " ,DataFine smalldatetime NULL"
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,IDConto int NULL"
        Ssql += vbCrLf & " ,IDCondizioni int NULL"
        Ssql += vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,Importo numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,Euro numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,IDCQuota int NULL"
        Ssql += vbCrLf & " ,DataTransazione smalldatetime NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' CespitiConservazione, CespitiProceduraAcquisti and CespitiTipoBene take ID NOT NULL
        ' without IDENTITY. Every insert must supply the ID, and with no key declared, duplicate
        ' IDs are accepted.
        Ssql = "CREATE TABLE  CespitiConservazione("
        Ssql += vbCrLf & " ID int NOT NULL "
        Ssql += vbCrLf & " ,Descrizione nvarchar (60)  NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' CespitiGareOfferte and CespitiOfferte below share their Description, currency and amount
        ' columns. Here Chiusa is bit NOT NULL default 0, so a new row starts with 0.
        Ssql = "CREATE TABLE  CespitiGareOfferte("
        Ssql += vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdCespite int NULL"
        Ssql += vbCrLf & " ,IdTipoOfferta int NULL"
        Ssql += vbCrLf & " ,DataAvvio smalldatetime NULL"
        Ssql += vbCrLf & " ,Chiusa bit NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,DataFine smalldatetime NULL"
        Ssql += vbCrLf & " ,Description nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,Importo numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,Euro numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  CespitiOfferte("
        Ssql += vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdCespite int NULL"
        Ssql += vbCrLf & " ,IdTipoOfferta int NULL"
        Ssql += vbCrLf & " ,IDContatto int NULL"
        Ssql += vbCrLf & " ,DataOfferta smalldatetime NULL"
        ' Approvata is bit NOT NULL default 0 and DataApprovazione is a separate nullable date;
        ' nothing in the schema requires the date when Approvata is 1.
        Ssql += vbCrLf & " ,Approvata bit NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,DataApprovazione smalldatetime NULL"
        Ssql += vbCrLf & " ,Description nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,Importo numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,Euro numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  CespitiProceduraAcquisti("
        Ssql += vbCrLf & " ID int NOT NULL "
        Ssql += vbCrLf & " ,Descrizione nvarchar (60)  NULL"
        ' Minimo and Massimo are independent nullable numeric(19,2) columns, and the schema does
        ' not check that Minimo does not exceed Massimo.
        Ssql += vbCrLf & " ,Minimo numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,Massimo numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,Finanziatore nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,IdTipo int NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' CespitiTipoBene has only ID and Descrizione. If its Execute fails, Resume Next in the
        ' handler continues at Exit Sub.
        Ssql = "CREATE TABLE  CespitiTipoBene("
        Ssql += vbCrLf & " ID int NOT NULL "
        Ssql += vbCrLf & " ,Descrizione nvarchar (60)  NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Exit Sub ends the normal path so that execution never falls through into ErrHandler
        ' after the last table is created.
        Exit Sub
' Reached only through On Error. Ssql still holds the statement that failed, because the next
' table's assignment has not run yet.
ErrHandler:
        ' MsgBox is modal, so each failing table halts the run until the message is dismissed;
        ' re-running against an existing database shows one message per table.
        MsgBox(Err.Description)
        ' SalvaInTxtComando receives the complete text of the failed statement, line breaks
        ' included.
        SalvaInTxtComando(Ssql)
        ' Resume Next continues at the statement after the one that raised the error, which is the
        ' assignment that starts the next table's Ssql, or Exit Sub after the last table. The
        ' handler stays active for the statements that follow.
        Resume Next
    End Sub
End Module
