' Rebuilds the supplier payables schedule from the double-entry ledger in Partitadoppia with a
' long, ordered chain of SQL statements on the shared connection cn. Ledger withdrawals of
' qualifying suppliers become FornitoriDebiti rows. Missing payment conditions, rates and currency
' amounts are then filled in, rows whose ledger transaction has gone are deleted, and each new
' debt gets a first FornitoriPagamenti row. Debts with several instalments are split in an ADO
' recordset loop that gets due dates from CalcolaData_scadenza. Ledger deposits are copied into
' FornitoriRatePagamenti, and AggiornaRateDebiti is called once for each supplier that has both
' debts and rate payments. Each step reads what the earlier ones wrote, so the order of the
' statements matters.
Imports ADODB
Partial Module CalcolaScadenze


    Public Sub CaricaDebitiScad(ByVal C_Fornitore As Double)

        Dim IntD_To_Date As Date
        ' Every runtime error jumps to the handler at the end, which resumes at the next
        ' statement. A failing SQL statement or field read is therefore skipped and the remaining
        ' steps still run.
        On Error GoTo Errore_Carica_Debiti
        Dim ddFinale As Date
        ' The month-by-month loads stop at 31 December of the year after the current one.
        ddFinale = DateSerial(Year(Today) + 1, 12, 31)

        Dim RegistroIniziale As Date
        Dim DaData As Date
        ' Both month loops start from Id_DataEsercizio, so the first chunk begins on that day
        ' rather than on the first of its month.
        RegistroIniziale = Id_DataEsercizio
        DaData = Id_DataEsercizio

        ' The branch is taken when IsNt reports C_Fornitore as unset. That path loads every
        ' supplier in monthly chunks, while the other path loads one supplier in a single
        ' statement.
        If IsNt(C_Fornitore) Then
            Do Until DaData > ddFinale
                ' Day 0 of the next month is the last day of the current one. For example, DaData
                ' 15/03 gives IntD_To_Date 31/03, so the chunk covers 15/03 to 31/03.
                IntD_To_Date = DateSerial(Year(DaData), Month(DaData) + 1, 0)
                sql = "INSERT INTO FornitoriDebiti"
                sql = sql & vbCrLf & "            (IDFornitore"
                sql = sql & vbCrLf & "            ,DataEmissione"
                sql = sql & vbCrLf & "            ,ImportoDebito"
                sql = sql & vbCrLf & "            ,IdValuta"
                sql = sql & vbCrLf & "            ,ImportoDebitoVal "
                sql = sql & vbCrLf & "            ,TassoC "
                sql = sql & vbCrLf & "            ,Descrizione"
                sql = sql & vbCrLf & "            ,IdPagamento"
                sql = sql & vbCrLf & "            ,IDBanca"
                sql = sql & vbCrLf & "            ,idProgettoRendiconto"
                sql = sql & vbCrLf & "            ,idTransazione"
                sql = sql & vbCrLf & "            ,idsede"
                sql = sql & vbCrLf & "            ,DataRegistrazione"
                sql = sql & vbCrLf & "            ,numerofattura"
                sql = sql & vbCrLf & "            ,Riba"
                sql = sql & vbCrLf & "            ,Presentata"
                sql = sql & vbCrLf & "            ,Bloccata"
                sql = sql & vbCrLf & "            ,idProgetto)"
                sql = sql & vbCrLf & "      SELECT"
                ' The ledger contact becomes the supplier, and the withdrawal becomes the debt in
                ' both the base currency (Europrelievi) and the original currency
                ' (ImportoPrelievi).
                sql = sql & vbCrLf & "            IdContatto"
                sql = sql & vbCrLf & "            ,DataTransazione"
                sql = sql & vbCrLf & "            ,Europrelievi"
                sql = sql & vbCrLf & "            ,IdValuta"
                sql = sql & vbCrLf & "            ,ImportoPrelievi "
                ' The exchange rate is foreign amount over base amount, rounded to 4 decimals. For
                ' example, 110 / 100 gives 1.1. The EuroPrelievi > 0 filter below keeps the
                ' divisor positive.
                sql = sql & vbCrLf & "            ,case when EuroPrelievi IS NULL Then 1 ELSE ROUND (ImportoPrelievi / Europrelievi ,4)END as TassoC "
                ' The description is cut to its first 50 characters.
                sql = sql & vbCrLf & "            ,Left(Description, 50)"
                sql = sql & vbCrLf & "            ,IdPagamento"
                ' IDBanca is inserted as 0. Riba, Presentata, Bloccata and idProgetto are also
                ' inserted as 0 a few lines below, and Riba is set later by the update keyed on
                ' IdTipoRimessa = 2.
                sql = sql & vbCrLf & "            ,0"
                sql = sql & vbCrLf & "            ,IdProgettorendiconto"
                sql = sql & vbCrLf & "            ,IdTransazione"
                sql = sql & vbCrLf & "            ,IdSede"
                sql = sql & vbCrLf & "            ,DataFattura"
                sql = sql & vbCrLf & "            ,NumeroFatturaAcquisto"
                sql = sql & vbCrLf & "            ,0"
                sql = sql & vbCrLf & "            ,0"
                sql = sql & vbCrLf & "            ,0"
                sql = sql & vbCrLf & "            ,0"
                sql = sql & vbCrLf & "            From Partitadoppia"
                ' Skips ledger rows already loaded for the same contact and transaction, so
                ' running this again adds only new withdrawals.
                sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
                sql = sql & vbCrLf & "                                Fornitoridebiti where IDFornitore =partitadoppia.IdContatto"
                sql = sql & vbCrLf & "                                AND IDTransazione = partitadoppia.Idtransazione)"
                ' Only contacts whose registry type maps to an account with IdMastro = 2 qualify.
                sql = sql & vbCrLf & "            AND Exists ( SELECT  C.IdContatto FROM    contatti C "
                sql = sql & vbCrLf & "                               INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
                sql = sql & vbCrLf & "                               INNER JOIN conti CO ON T.IDConto = CO.IdConto"
                sql = sql & vbCrLf & "                               WHERE (CO.IdMastro = 2)"
                sql = sql & vbCrLf & "                               AND (C.IdContatto = Partitadoppia.IdContatto)"
                sql = sql & vbCrLf & "                        )"
                ' The contact must also appear in CercaStatoBadge. Debts of contacts missing from
                ' it are deleted further down.
                sql = sql & vbCrLf & "            AND Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
                sql = sql & vbCrLf & "                         WHERE (C2.IdContatto = PartitaDoppia.idContatto)"
                sql = sql & vbCrLf & "                       )"
                sql = sql & vbCrLf & " AND EuroPrelievi > 0"
                ' Transactions recorded in ScadenziarioChiuso for the same number, sede and
                ' contact are left out of the schedule.
                sql = sql & vbCrLf & " and not exists (select numerotransazione from ScadenziarioChiuso"
                sql = sql & vbCrLf & " where numerotransazione = Partitadoppia.numerotransazione and idsede = Partitadoppia.idsede and idcontatto=Partitadoppia.idcontatto)"
                ' The month bounds are passed through StringaData and applied with BETWEEN, which
                ' is inclusive at both ends.
                sql = sql & vbCrLf & " AND DataTransazione BETWEEN " & StringaData(DaData) & " AND " & StringaData(IntD_To_Date)
                cn.Execute(sql)
                ' Moves to the first day of the next month, so every later chunk covers a full
                ' month.
                DaData = DateSerial(Year(DaData), Month(DaData) + 1, 1)
                IntD_To_Date = DateSerial(Year(DaData), Month(DaData) + 1, 0)
            Loop
        Else
            ' Single-supplier load: one statement, restricted to the given contact.
            sql = "INSERT INTO FornitoriDebiti"
            sql = sql & vbCrLf & "            (IDFornitore"
            sql = sql & vbCrLf & "            ,DataEmissione"
            sql = sql & vbCrLf & "            ,ImportoDebito"
            sql = sql & vbCrLf & "            ,IdValuta"
            sql = sql & vbCrLf & "            ,ImportoDebitoVal "
            sql = sql & vbCrLf & "            ,TassoC "
            sql = sql & vbCrLf & "            ,Descrizione"
            sql = sql & vbCrLf & "            ,IdPagamento"
            sql = sql & vbCrLf & "            ,IDBanca"
            sql = sql & vbCrLf & "            ,idProgettoRendiconto"
            sql = sql & vbCrLf & "            ,idTransazione"
            sql = sql & vbCrLf & "            ,idsede"
            sql = sql & vbCrLf & "            ,DataRegistrazione"
            sql = sql & vbCrLf & "            ,numerofattura"
            sql = sql & vbCrLf & "            ,Riba"
            sql = sql & vbCrLf & "            ,Presentata"
            sql = sql & vbCrLf & "            ,Bloccata"
            sql = sql & vbCrLf & "            ,idProgetto)"
            sql = sql & vbCrLf & "      SELECT"
            sql = sql & vbCrLf & "            IdContatto"
            sql = sql & vbCrLf & "            ,DataTransazione"
            sql = sql & vbCrLf & "            ,Europrelievi"
            sql = sql & vbCrLf & "            ,IdValuta"
            sql = sql & vbCrLf & "            ,ImportoPrelievi "
            sql = sql & vbCrLf & "            ,case when EuroPrelievi IS NULL Then 1 ELSE ROUND (ImportoPrelievi / Europrelievi ,4)END as TassoC "
            sql = sql & vbCrLf & "            ,Left(Description, 50)"
            sql = sql & vbCrLf & "            ,IdPagamento"
            sql = sql & vbCrLf & "            ,0"
            sql = sql & vbCrLf & "            ,IdProgettorendiconto"
            sql = sql & vbCrLf & "            ,IdTransazione"
            sql = sql & vbCrLf & "            ,IdSede"
            sql = sql & vbCrLf & "            ,DataFattura"
            sql = sql & vbCrLf & "            ,NumeroFatturaAcquisto"
            sql = sql & vbCrLf & "            ,0"
            sql = sql & vbCrLf & "            ,0"
            sql = sql & vbCrLf & "            ,0"
            sql = sql & vbCrLf & "            ,0"
            sql = sql & vbCrLf & "            From Partitadoppia"
            sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
            sql = sql & vbCrLf & "                                Fornitoridebiti where IDFornitore =partitadoppia.IdContatto"
            sql = sql & vbCrLf & "                                AND IDTransazione = partitadoppia.Idtransazione)"
            sql = sql & vbCrLf & "            AND Exists ( SELECT  C.IdContatto FROM    contatti C "
            sql = sql & vbCrLf & "                               INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
            sql = sql & vbCrLf & "                               INNER JOIN conti CO ON T.IDConto = CO.IdConto"
            sql = sql & vbCrLf & "                               WHERE (CO.IdMastro = 2)"
            sql = sql & vbCrLf & "                               AND (C.IdContatto = Partitadoppia.IdContatto)"
            sql = sql & vbCrLf & "                        )"
            sql = sql & vbCrLf & "            AND  Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
            sql = sql & vbCrLf & "                          WHERE (C2.IdContatto = Partitadoppia.IdContatto)"
            sql = sql & vbCrLf & "                        )"
            sql = sql & vbCrLf & " AND EuroPrelievi > 0"
            If Not IsNt(C_Fornitore) Then
                sql = sql & vbCrLf & " AND Partitadoppia.idcontatto =" & C_Fornitore
            End If
            sql = sql & vbCrLf & " and not exists (select numerotransazione from ScadenziarioChiuso"
            sql = sql & vbCrLf & " where numerotransazione = Partitadoppia.numerotransazione and idsede = Partitadoppia.idsede and idcontatto=Partitadoppia.idcontatto)"

            ' Takes every withdrawal after F_DataBilancio, with no upper date limit and no monthly
            ' chunks.
            sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(F_DataBilancio)
            cn.Execute(sql)
        End If

        ' Copies the supplier's default payment condition onto debts that lack one. In SQL, NOT
        ' (NULL > 0) is not true, so this matches 0 and negative values but not NULL. This update
        ' is not restricted by C_Fornitore.
        sql = "Update FornitoriDebiti  Set IdPagamento = (Select IdPagamento from   Contatti  "
        sql = sql & vbCrLf & "where Contatti.idcontatto = FornitoriDebiti.IdFornitore )"
        sql = sql & vbCrLf & "where not FornitoriDebiti.IdPagamento >0"
        cn.Execute(sql)

        ' A zero exchange rate is replaced by 1, so the debt is treated as already in base
        ' currency.
        sql = "Update FornitoriDebiti  Set TassoC =1 "
        sql = sql & vbCrLf & "where TassoC =0"
        If Not IsNt(C_Fornitore) Then
            sql = sql & vbCrLf & " AND IdFornitore =" & C_Fornitore
        End If
        cn.Execute(sql)

        ' When the original-currency amount is missing or zero, it takes the base amount.
        sql = "Update FornitoriDebiti  Set ImportoDebitoVal =ImportoDebito "
        sql = sql & vbCrLf & "where ImportoDebitoVal Is Null OR ImportoDebitoVal =0"
        If Not IsNt(C_Fornitore) Then
            sql = sql & vbCrLf & " AND IdFornitore =" & C_Fornitore
        End If
        cn.Execute(sql)

        ' First fallback: the lowest single-instalment condition due immediately (Scadenza1 = 0)
        ' that is not remittance type 2. If no such condition exists, the subquery yields NULL and
        ' the debt's IdPagamento becomes NULL.
        sql = "Update FornitoriDebiti  Set IdPagamento = (Select Min(IDPagamento) FROM  CondizioniPagamento "
        sql = sql & vbCrLf & " WHERE (NRrate = 1) AND (Scadenza1 = 0) AND NOT CondizioniPagamento.IdTipoRimessa = 2 )"
        sql = sql & vbCrLf & "where not FornitoriDebiti.IdPagamento >0"
        If Not IsNt(C_Fornitore) Then
            sql = sql & vbCrLf & " AND IdFornitore =" & C_Fornitore
        End If
        cn.Execute(sql)

        ' Second fallback: the lowest condition of any kind except type 2. Like the first, it
        ' cannot reach rows that are already NULL.
        sql = "Update FornitoriDebiti  Set IdPagamento = (Select Min(IDPagamento) FROM  CondizioniPagamento WHERE NOT CondizioniPagamento.IdTipoRimessa = 2  )"
        sql = sql & vbCrLf & "where not FornitoriDebiti.IdPagamento >0"
        If Not IsNt(C_Fornitore) Then
            sql = sql & vbCrLf & " AND IdFornitore =" & C_Fornitore
        End If
        cn.Execute(sql)

        ' Catches the NULLs left by the steps above. For example, a contact with no default
        ' condition and no immediate single-instalment condition ends up here with the lowest
        ' non-type-2 IdPagamento.
        sql = "Update FornitoriDebiti  Set IdPagamento = (Select Min(IDPagamento) FROM  CondizioniPagamento WHERE NOT CondizioniPagamento.IdTipoRimessa = 2 )"
        sql = sql & vbCrLf & "where   FornitoriDebiti.IdPagamento  IS NULL"
        If Not IsNt(C_Fornitore) Then
            sql = sql & vbCrLf & " AND IdFornitore =" & C_Fornitore
        End If
        cn.Execute(sql)

        ' Debts and payments whose condition has IdTipoRimessa = 2 are flagged as Riba. This
        ' applies to all suppliers and only ever sets the flag.
        sql = "Update FornitoriDebiti  Set Riba = 1 where exists (Select IdTiporimessa from   CondizioniPagamento  "
        sql = sql & vbCrLf & "where CondizioniPagamento.IDPagamento = FornitoriDebiti.IdPagamento And CondizioniPagamento.IdTipoRimessa = 2)"
        cn.Execute(sql)

        sql = "Update FornitoriPagamenti  Set Riba = 1 where exists (Select IdTiporimessa from   CondizioniPagamento  "
        sql = sql & vbCrLf & "where CondizioniPagamento.IDPagamento = FornitoriPagamenti.IdPagamento And CondizioniPagamento.IdTipoRimessa = 2)"
        cn.Execute(sql)


        ' Removes debts of suppliers no longer listed in CercaStatoBadge.
        sql = "Delete From  FornitoriDebiti"
        sql = sql & vbCrLf & "   WHERE NOT  Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
        sql = sql & vbCrLf & "          WHERE (C2.IdContatto = FornitoriDebiti.IdFornitore)"
        sql = sql & vbCrLf & "          )"
        cn.Execute(sql)


        ' The next three deletes drop debts, payments and rate payments whose contact and
        ' transaction pair no longer exists in the ledger. Between them, payments left without a
        ' debt are also removed.
        sql = "Delete From  FornitoriDebiti"
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =Fornitoridebiti.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = Fornitoridebiti.Idtransazione)"
        cn.Execute(sql)

        sql = "Delete From  FornitoriPagamenti"
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =FornitoriPagamenti.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = FornitoriPagamenti.Idtransazione)"
        cn.Execute(sql)


        sql = "Delete From FornitoriPagamenti"
        sql = sql & vbCrLf & "            Where Not Exists(Select IdDebito from"
        sql = sql & vbCrLf & "            FornitoriDebiti  where IdDebito =FornitoriPagamenti.IdDebito )"
        cn.Execute(sql)

        sql = "Delete From FornitoriRatePagamenti"
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =FornitoriRatePagamenti.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = FornitoriRatePagamenti.Idtransazione)"
        cn.Execute(sql)


        ' Each debt that has no payment row yet gets one covering the whole amount as instalment
        ' 1. Existing schedules are kept untouched.
        sql = "INSERT INTO FornitoriPagamenti"
        sql = sql & vbCrLf & " (IdDebito"
        sql = sql & vbCrLf & "            ,IdFornitore"
        sql = sql & vbCrLf & "            ,NRrate"
        sql = sql & vbCrLf & "            ,RataNr"
        sql = sql & vbCrLf & "            ,IdData"
        sql = sql & vbCrLf & "            ,DataPagamento"
        sql = sql & vbCrLf & "            ,ImportoPagamento"
        sql = sql & vbCrLf & "            ,IdValuta"
        sql = sql & vbCrLf & "            ,ImportoPagamentoVal  "
        sql = sql & vbCrLf & "            ,TassoC "
        sql = sql & vbCrLf & "            ,IDPagamento"
        sql = sql & vbCrLf & "            ,IDBanca"
        sql = sql & vbCrLf & "            ,Pagato"
        sql = sql & vbCrLf & "            ,ImportoPagato"
        sql = sql & vbCrLf & "            ,idprogettoRendiconto"
        sql = sql & vbCrLf & "            ,idTransazione"
        sql = sql & vbCrLf & "            ,idsede"
        sql = sql & vbCrLf & "            ,numerofattura"
        sql = sql & vbCrLf & "            ,Bloccata"
        sql = sql & vbCrLf & "            ,riba"
        sql = sql & vbCrLf & "            ,Presentata"
        sql = sql & vbCrLf & "            ,Seleziona)"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "  CC.IdDebito"
        sql = sql & vbCrLf & "              , CC.IDFornitore"
        sql = sql & vbCrLf & "              , CP.NRrate"
        sql = sql & vbCrLf & "              ,1"
        sql = sql & vbCrLf & "              , CC.DataEmissione "
        ' Adding the integer Scadenza1 to the emission date moves it by that many days. For
        ' example, 10/01 plus 30 gives 09/02. With no condition, the emission date is used.
        sql = sql & vbCrLf & "              , CASE WHEN CP.Scadenza1 IS NULL THEN CC.DataEmissione ELSE CC.DataEmissione + CP.Scadenza1 END AS DataScadenza"
        sql = sql & vbCrLf & "              , CC.ImportoDebito"
        sql = sql & vbCrLf & "              , CC.IdValuta"
        sql = sql & vbCrLf & "              , CC.ImportoDebitoVal "
        sql = sql & vbCrLf & "              , CC.TassoC "
        sql = sql & vbCrLf & "              , CC.IdPagamento"
        sql = sql & vbCrLf & "              , CC.IDBanca"
        sql = sql & vbCrLf & "              ,0"
        ' Pagato and ImportoPagato start at 0. The zeros further down fill Bloccata, Presentata
        ' and Seleziona, while Riba is copied from the debt.
        sql = sql & vbCrLf & "              ,0"
        sql = sql & vbCrLf & "              , CC.idProgettoRendiconto"
        sql = sql & vbCrLf & "              ,CC.idTransazione"
        sql = sql & vbCrLf & "              , CC.idsede"
        sql = sql & vbCrLf & "              , CC.numerofattura"
        sql = sql & vbCrLf & "              ,0"
        sql = sql & vbCrLf & "              , CC.Riba"
        sql = sql & vbCrLf & "              ,0"
        sql = sql & vbCrLf & "              ,0"
        sql = sql & vbCrLf & " FROM         FornitoriDebiti  AS CC "
        ' The LEFT JOIN still creates rows for debts whose IdPagamento matches no condition. Their
        ' NRrate comes out NULL and is set to 1 just below.
        sql = sql & vbCrLf & "              LEFT JOIN  CondizioniPagamento AS CP ON CC.IdPagamento = CP.IDPagamento"
        sql = sql & vbCrLf & "            Where Not Exists(Select IdDebito from"
        sql = sql & vbCrLf & "            FornitoriPagamenti  where IDFornitore =CC.IDFornitore "
        sql = sql & vbCrLf & "            AND IdDebito = CC.IdDebito)"

        If Not IsNt(C_Fornitore) Then
            sql = sql & vbCrLf & " AND CC.IDFornitore =" & C_Fornitore
        End If
        cn.Execute(sql)

        sql = "UPDATE FornitoriPagamenti"
        sql = sql & vbCrLf & " SET NRrate = 1 where NRrate is null"
        cn.Execute(sql)
        sql = "UPDATE FornitoriPagamenti"
        sql = sql & vbCrLf & " SET ImportoPagatoval =0  where ImportoPagatoval is null"
        cn.Execute(sql)

        ' Runs the payment-condition fallback chain again, this time without the supplier filter,
        ' and also fills NULL conditions on payment rows.
        sql = "Update FornitoriDebiti  Set IdPagamento = (Select IdPagamento from   Contatti  "
        sql = sql & vbCrLf & "where Contatti.idcontatto = FornitoriDebiti.IdFornitore )"
        sql = sql & vbCrLf & "where not FornitoriDebiti.IdPagamento >0"
        cn.Execute(sql)

        sql = "Update FornitoriDebiti  Set IdPagamento = (Select Min(IDPagamento) FROM  CondizioniPagamento"
        sql = sql & vbCrLf & " WHERE (NRrate = 1) AND (Scadenza1 = 0) AND NOT CondizioniPagamento.IdTipoRimessa = 2)"

        sql = sql & vbCrLf & "where not FornitoriDebiti.IdPagamento >0"
        cn.Execute(sql)

        sql = "Update FornitoriDebiti  Set IdPagamento = (Select Min(IDPagamento) FROM  CondizioniPagamento WHERE NOT CondizioniPagamento.IdTipoRimessa = 2  )"
        sql = sql & vbCrLf & "where   FornitoriDebiti.IdPagamento IS NULL"
        cn.Execute(sql)

        sql = "Update FornitoriPagamenti  Set IdPagamento = (Select Min(IDPagamento) FROM  CondizioniPagamento WHERE NOT CondizioniPagamento.IdTipoRimessa = 2  )"
        sql = sql & vbCrLf & "where   FornitoriPagamenti.IdPagamento IS NULL"
        cn.Execute(sql)
        ' These module-level names point at the three supplier tables. They are assigned before
        ' CalcolaData_scadenza and AggiornaRateDebiti are called.
        NomeTabella = "fornitoridebiti"
        NomeTabellaPagamento = "fornitoriPagamenti"
        TabRate = "FornitoriRatePagamenti"

        Dim DataFat As Date
        Dim Nr_Doc As Integer
        Dim PagamentoIniziale As Integer
        Dim NrRate As Integer
        Dim NumeroRataIniziale As Integer
        Dim DataPag As Date
        Dim ImportoPG As Double
        Dim ImportoPGval As Double
        Dim C_Banca As Double
        Dim FlagPagato As Boolean
        Dim ImportoPagato As Double
        Dim C_Progetto As Double
        Dim idTransazione As Double
        Dim Sede As Integer
        Dim NumFattura As String
        Dim Bloccata As Boolean
        Dim Riba As Boolean
        Dim Presentata As Boolean
        Dim ipgval As Double
        Dim IPGNval As Double
        Dim IPGt As Double
        Dim IPGtval As Double
        Dim DataScad As Date
        ' Declared as Object and read through .Value, so a NULL currency or rate is copied to the
        ' new instalments as DBNull instead of failing a numeric conversion.
        Dim C_Valuta As Object
        Dim TassoCambio As Object

        With rrcd0
            sql = "Select * from fornitoripagamenti where "
            sql = sql & vbCrLf & " NrRate > 1  "
            If Not IsNt(C_Fornitore) Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " IDFornitore =" & C_Fornitore
            End If
            ' A keyset cursor with pessimistic locking lets the loop rewrite the current row and
            ' append instalments through the same recordset.
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Do Until .EOF
                ' Rows added below come after the others in the recordset and are not split again.
                If !RataNr > 1 Then
                    .MoveNext()
                    Continue Do
                End If

                ' C_Contatto is not declared in this method. It keeps the supplier of the row
                ' being split.
                C_Contatto = !idFornitore
                DataFat = !IdData
                Nr_Doc = !idDebito
                PagamentoIniziale = !idpagamento
                NrRate = !NrRate
                NumeroRataIniziale = !RataNr
                DataPag = !DataPagamento
                ImportoPG = !ImportoPagamento
                ImportoPGval = !ImportoPagamentoVal
                C_Banca = !IDBanca
                FlagPagato = !Pagato
                ImportoPagato = !ImportoPagato
                C_Progetto = !idprogettoRendiconto
                idTransazione = !idTransazione
                Sede = !Idsede
                NumFattura = !NumeroFattura
                Bloccata = !Bloccata
                Riba = !Riba
                Presentata = !Presentata
                C_Valuta = !IdValuta.Value
                TassoCambio = !TassoC.Value
                ' Each instalment gets the total divided by NrRate, rounded to 2 decimals, in both
                ' currencies.
                ipgval = Math.Round(ImportoPG / NrRate, 2)
                IPGNval = Math.Round(ImportoPGval / NrRate, 2)

                ' Running totals of the amounts assigned so far, starting with instalment 1.
                IPGt = ipgval
                IPGtval = IPGNval


                !NRrate = NrRate
                !RataNr = 1
                !IdData = DataFat
                !DataPagamento = DataPag
                !ImportoPagamento = ipgval
                !ImportoPagato = 0
                !ImportoPagamentoVal = IPGNval
                !ImportoPagatoVal = 0
                ' Writes instalment 1 back before AddNew is used. Each instalment starts with
                ' nothing paid, so payments can settle it.
                .Update()
                ' Remembers where instalment 1 sits so the loop can return to it after the
                ' appends.
                Dim Segno As Integer = .AbsolutePosition
                ' Instalment 1 keeps its original due date. Instalments 2 to NrRate are created
                ' here.
                For i = 2 To NrRate


                    ' The due date for instalment i comes from CalcolaData_scadenza, given the
                    ' invoice date and the payment condition.
                    DataScad = CalcolaData_scadenza(DataFat, PagamentoIniziale, i)
                    ' The last instalment takes the remainder, so the parts add up exactly to the
                    ' total. For example, 100.00 in 3 instalments gives 33.33, then 33.33 (running
                    ' total 66.66), then 100.00 − 66.66 = 33.34.
                    If i < NrRate Then
                        IPGt = IPGt + ipgval
                        IPGtval = IPGtval + IPGNval
                    Else
                        ipgval = ImportoPG - IPGt
                        IPGNval = ImportoPGval - IPGtval


                    End If

                    ' Each new row copies supplier, bank, project, transaction, invoice and flags
                    ' from instalment 1, and links to the same debt through IdDebito.
                    .AddNew()

                    !NRrate = NrRate
                    !RataNr = i
                    !IdData = DataFat
                    !DataPagamento = DataScad
                    !ImportoPagamento = ipgval
                    !IdValuta = C_Valuta
                    !ImportoPagamentoVal = IPGNval
                    !TassoC = TassoCambio
                    !ImportoPagato = 0
                    !ImportoPagatoVal = 0

                    !idFornitore = C_Contatto
                    !IDPagamento = PagamentoIniziale
                    !IDBanca = C_Banca
                    !Pagato = FlagPagato
                    !idprogettoRendiconto = C_Progetto
                    !idTransazione = idTransazione
                    !idsede = Sede
                    !numerofattura = NumFattura
                    !Bloccata = Bloccata
                    !riba = Riba
                    !Presentata = Presentata

                    !IdDebito = Nr_Doc
                    ' Saves each instalment as soon as its fields are set, before the next AddNew.
                    .Update()

                Next i
                ' AddNew leaves the cursor on the last added row, so it goes back before moving on.
                .AbsolutePosition = Segno


                ' Continues from the row after instalment 1.
                .MoveNext()
            Loop
            .Close()
        End With
        ' Normalizes any remaining NULL paid amounts to 0.
        sql = "UPDATE FornitoriPagamenti"
        sql = sql & vbCrLf & " SET ImportoPagatoval =0  where ImportoPagatoval is null"
        cn.Execute(sql)
        ddFinale = DateSerial(Year(Today) + 1, 12, 31)
        RegistroIniziale = Id_DataEsercizio
        DaData = Id_DataEsercizio
        ' Ledger deposits are loaded as supplier rate payments, with the same choice between
        ' monthly chunks for all suppliers and one statement for a single supplier.
        If IsNt(C_Fornitore) Then

            Do Until DaData > ddFinale
                IntD_To_Date = DateSerial(Year(DaData), Month(DaData) + 1, 0)
                sql = "INSERT INTO FornitoriRatePagamenti"
                sql = sql & vbCrLf & "            (IdRata"
                sql = sql & vbCrLf & "            ,IdDebito"
                sql = sql & vbCrLf & "            ,IdTransazione"
                sql = sql & vbCrLf & "            ,IdFornitore"
                sql = sql & vbCrLf & "            ,DataPagato"
                sql = sql & vbCrLf & "            ,ImportoPagato"
                sql = sql & vbCrLf & "            ,ImportoPagatoVal "
                sql = sql & vbCrLf & "            ,IdValuta"
                sql = sql & vbCrLf & "            ,TassoC "
                sql = sql & vbCrLf & "            ,IDBanca)"
                sql = sql & vbCrLf & " SELECT"
                ' IdRata and IdDebito are inserted as 0, so the payments start unlinked to any
                ' instalment or debt.
                sql = sql & vbCrLf & " 0"
                sql = sql & vbCrLf & " , 0"
                sql = sql & vbCrLf & " , IdTransazione"
                sql = sql & vbCrLf & " , IdContatto"
                ' The transaction date is stored as smalldatetime, which keeps precision only to
                ' the minute.
                sql = sql & vbCrLf & " , CAST(DataTransazione AS smalldatetime) AS DataTransazione"
                sql = sql & vbCrLf & " , EuroDepositi"
                sql = sql & vbCrLf & " , ImportoDepositi"
                sql = sql & vbCrLf & " , IdValuta"
                ' The exchange rate is the foreign deposit over the base deposit. For example, 55
                ' / 50 gives 1.1. The fallback of 1 is not reached because EuroDepositi > 0 is
                ' required.
                sql = sql & vbCrLf & " , CASE WHEN EuroDepositi > 0 then ImportoDepositi/EuroDepositi ELSE 1 END"
                ' The ledger account of the deposit is stored as IDBanca.
                sql = sql & vbCrLf & " , IdConto"
                sql = sql & vbCrLf & " FROM "
                sql = sql & vbCrLf & " Partitadoppia P"
                sql = sql & vbCrLf & " WHERE "
                ' Duplicates are checked on IdTransazione alone, whatever the contact.
                sql = sql & vbCrLf & " NOT Exists (SELECT IdTransazione FROM FornitoriRatePagamenti B"
                sql = sql & vbCrLf & "                     WHERE IdTransazione = P.idTransazione)"
                ' In the all-supplier path, deposits are loaded only for contacts that already
                ' have a debt.
                sql = sql & vbCrLf & " AND Exists (Select IdFornitore from FornitoriDebiti where idFornitore = p.idcontatto )"
                sql = sql & vbCrLf & " AND Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
                sql = sql & vbCrLf & "          WHERE (C2.IdContatto = P.IdContatto)"
                sql = sql & vbCrLf & "          )"
                sql = sql & vbCrLf & " AND EuroDepositi > 0"
                sql = sql & vbCrLf & " and not exists (select numerotransazione from ScadenziarioChiuso"
                sql = sql & vbCrLf & " where numerotransazione = p.numerotransazione and idsede = p.idsede and idcontatto=p.idcontatto)"
                sql = sql & vbCrLf & " AND DataTransazione BETWEEN " & StringaData(DaData) & " AND " & StringaData(IntD_To_Date)
                cn.Execute(sql)
                DaData = DateSerial(Year(DaData), Month(DaData) + 1, 1)
                IntD_To_Date = DateSerial(Year(DaData), Month(DaData) + 1, 0)
            Loop
        Else
            sql = "INSERT INTO FornitoriRatePagamenti"
            sql = sql & vbCrLf & "            (IdRata"
            sql = sql & vbCrLf & "            ,IdDebito"
            sql = sql & vbCrLf & "            ,IdTransazione"
            sql = sql & vbCrLf & "            ,IdFornitore"
            sql = sql & vbCrLf & "            ,DataPagato"
            sql = sql & vbCrLf & "            ,ImportoPagato"
            sql = sql & vbCrLf & "            ,ImportoPagatoVal "
            sql = sql & vbCrLf & "            ,IdValuta"
            sql = sql & vbCrLf & "            ,TassoC "
            sql = sql & vbCrLf & "            ,IDBanca)"
            sql = sql & vbCrLf & " SELECT"
            sql = sql & vbCrLf & " 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , IdTransazione"
            sql = sql & vbCrLf & " , IdContatto"
            sql = sql & vbCrLf & " , CAST(DataTransazione AS smalldatetime) AS DataTransazione"
            sql = sql & vbCrLf & " , EuroDepositi"
            sql = sql & vbCrLf & " , ImportoDepositi"
            sql = sql & vbCrLf & " , IdValuta"
            sql = sql & vbCrLf & " , CASE WHEN EuroDepositi > 0 then ImportoDepositi/EuroDepositi ELSE 1 END"
            sql = sql & vbCrLf & " , IdConto"
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " Partitadoppia P"
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " NOT Exists (SELECT IdTransazione FROM FornitoriRatePagamenti B"
            sql = sql & vbCrLf & "                     WHERE IdTransazione = P.idTransazione)"
            sql = sql & vbCrLf & " AND  Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
            sql = sql & vbCrLf & "          WHERE (C2.IdContatto = p.IdContatto)"
            sql = sql & vbCrLf & "          )"
            sql = sql & vbCrLf & " AND EuroDepositi > 0"
            If Not IsNt(C_Fornitore) Then
                sql = sql & vbCrLf & " AND P.idcontatto =" & C_Fornitore
            End If
            sql = sql & vbCrLf & " and not exists (select numerotransazione from ScadenziarioChiuso"
            sql = sql & vbCrLf & " where numerotransazione = p.numerotransazione and idsede = p.idsede and idcontatto=p.idcontatto)"

            ' The single-supplier path takes deposits after F_DataBilancio and before the year ten
            ' years from now.
            sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(F_DataBilancio)
            sql = sql & vbCrLf & " AND Year(DataTransazione) < " & Year(Today) + 10
            cn.Execute(sql)
        End If

        ' Lists each supplier, once, that has debts and at least one rate payment. The list is
        ' restricted to C_Fornitore when one is given.
        sql = "SELECT     "
        sql = sql & vbCrLf & " IdFornitore"
        sql = sql & vbCrLf & " FROM  FornitoriDebiti F"
        sql = sql & vbCrLf & " WHERE  exists  "
        sql = sql & vbCrLf & " (SELECT IdFornitore from FornitoriRatePagamenti FR where idFornitore=F.IdFornitore)"
        If Not IsNt(C_Fornitore) Then
            sql = sql & vbCrLf & " AND IdFornitore =" & C_Fornitore
        End If
        sql = sql & vbCrLf & " GROUP BY IdFornitore"
        rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do Until rrcd3.EOF
            Dim CT As Double
            CT = rrcd3!IdFornitore
            ' AggiornaRateDebiti runs once per listed supplier, after all debts, instalments and
            ' rate payments above are in place.
            AggiornaRateDebiti(CT)
            rrcd3.MoveNext()
        Loop
        rrcd3.Close()

        ' Exit Sub stops normal flow from falling into the error handler.
        Exit Sub
Errore_Carica_Debiti:
        ' Resumes at the statement after the one that failed, so one error does not stop the
        ' rebuild. The failed step leaves no trace beyond its missing effect.
        Resume Next
    End Sub

End Module
