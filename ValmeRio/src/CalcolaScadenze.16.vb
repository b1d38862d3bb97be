' Builds the customer receivables schedule from the double-entry ledger and applies incoming
' payments to it. CaricaCreditiScad copies qualifying EuroDepositi entries from Partitadoppia into
' ClientiCrediti, fills in default payment terms and rates, and deletes rows whose ledger entry or
' badge is gone. Each credit then gets an installment row in ClientiIncassi. Credits whose terms
' call for several installments are split, with CalcolaData_scadenza giving the due dates.
' EuroPrelievi entries are loaded into ClientiRateIncassi as unallocated payments (IdDebito 0) and
' applied, earliest due first, to the open installments of the same contact. Every stage reads the
' tables written by the stage before it through the shared connection cn and the shared sql
' string, so the order of the statements matters.
Imports ADODB
Partial Module CalcolaScadenze

    ''' <summary>
    ''' When IsNt(C_Fornitore) is true, the loads cover every contact. Otherwise the inserts, the
    ''' installment creation, the split and the payment matching are limited to that one contact.
    ''' The default-fixing updates and the cleanup deletes run over the whole tables in both cases.
    ''' </summary>
    Public Sub CaricaCreditiScad(ByVal C_Fornitore As Double)
        On Error GoTo Err_carica
        Dim DataRifA As Date
        Dim EDataRif As Date
        Dim DataRifDa As Date
        Dim DataRifAl As Date


        ' Upper bound of the month-by-month load: the last day of December of the year after the
        ' current one, so entries dated up to a year ahead are also picked up.
        DataRifA = DateSerial(Year(Today()) + 1, 12, 31)
        EDataRif = Id_DataEsercizio
        ' The first window starts on Id_DataEsercizio itself, not on the first day of its month;
        ' every later window starts on a first of the month.
        DataRifDa = Id_DataEsercizio

        ' In the all-contacts case the credit insert is issued once per calendar month, so each
        ' statement covers a single month of Partitadoppia rows.
        If IsNt(C_Fornitore) Then
            Do While DataRifDa <= DataRifA
                ' Day 0 of the following month is the last day of the current one, so a March
                ' DataRifDa gives day 31 of March. Month 12 + 1 rolls over into January of the
                ' next year, which yields the last day of December.
                DataRifAl = DateSerial(Year(DataRifDa), Month(DataRifDa) + 1, 0)


                ' Copies each qualifying entry as a credit. The NOT EXISTS on IDFornitore plus
                ' IDTransazione makes a rerun skip entries that are already loaded, so repeated
                ' calls do not duplicate credits.
                sql = "INSERT INTO ClientiCrediti"
                sql = sql & vbCrLf & "            (IDFornitore"
                sql = sql & vbCrLf & "            ,DataEmissione"
                sql = sql & vbCrLf & "            ,ImportoDebito"
                sql = sql & vbCrLf & "            ,IdValuta"
                sql = sql & vbCrLf & "            ,ImportoDebitoVal"
                sql = sql & vbCrLf & "            ,Tassoc"
                sql = sql & vbCrLf & "            ,Descrizione"
                sql = sql & vbCrLf & "            ,IdPagamento"
                sql = sql & vbCrLf & "            ,IDBanca"
                sql = sql & vbCrLf & "            ,idProgettoRendiconto"
                sql = sql & vbCrLf & "            ,idTransazione"
                sql = sql & vbCrLf & "            ,idsede"
                sql = sql & vbCrLf & "            ,DataRegistrazione"
                sql = sql & vbCrLf & "            ,numerofattura"
                sql = sql & vbCrLf & "            ,riba"
                sql = sql & vbCrLf & "            ,Presentata"
                sql = sql & vbCrLf & "            ,Bloccata)"
                sql = sql & vbCrLf & " "
                sql = sql & vbCrLf & "      SELECT"
                sql = sql & vbCrLf & "            IdContatto"
                sql = sql & vbCrLf & "            ,DataTransazione"
                sql = sql & vbCrLf & "            ,EuroDepositi"
                sql = sql & vbCrLf & "            ,IdValuta"
                sql = sql & vbCrLf & "            ,ImportoDepositi"
                ' Exchange rate is the currency amount over the euro amount: ImportoDepositi 110
                ' with EuroDepositi 100 gives 1.1. The zero guard yields 1 instead of dividing by
                ' zero.
                sql = sql & vbCrLf & "            ,CASE WHEN EuroDepositi =0 THEN 1 ELSE ImportoDepositi/EuroDepositi END as TassoC"
                ' Descrizione receives at most the first 50 characters of Description.
                sql = sql & vbCrLf & "            ,Left(Description, 50)"
                sql = sql & vbCrLf & "            ,IdPagamento"
                ' IDBanca starts at 0. The three trailing zeros set riba, Presentata and Bloccata;
                ' riba is recomputed from the payment terms further down.
                sql = sql & vbCrLf & "            ,0"
                sql = sql & vbCrLf & "            ,IdProgettorendiconto"
                sql = sql & vbCrLf & "            ,IdTransazione"
                sql = sql & vbCrLf & "            ,IdSede"
                sql = sql & vbCrLf & "            ,DataFattura"
                sql = sql & vbCrLf & "            ,NumeroFatturaAcquisto"
                sql = sql & vbCrLf & "            ,0"
                sql = sql & vbCrLf & "            ,0"
                sql = sql & vbCrLf & "            ,0"
                sql = sql & vbCrLf & "            From Partitadoppia"
                sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
                sql = sql & vbCrLf & "            ClientiCrediti where IDFornitore =partitadoppia.IdContatto"
                sql = sql & vbCrLf & "            AND IDTransazione = partitadoppia.Idtransazione)"
                ' Only contacts whose anagraphic type maps to an account with IdMastro 3 qualify,
                ' and they must also appear in CercaStatoBadge.
                sql = sql & vbCrLf & "            AND Exists ( SELECT  C.IdContatto FROM    contatti C "
                sql = sql & vbCrLf & "                               INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
                sql = sql & vbCrLf & "                               INNER JOIN conti CO ON T.IDConto = CO.IdConto"
                sql = sql & vbCrLf & "                               WHERE (CO.IdMastro = 3)"
                sql = sql & vbCrLf & "                               AND (C.IdContatto = Partitadoppia.IdContatto)"
                sql = sql & vbCrLf & "                        )"
                sql = sql & vbCrLf & "            AND Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
                sql = sql & vbCrLf & "                         WHERE (C2.IdContatto = PartitaDoppia.idContatto)"
                sql = sql & vbCrLf & "                       )"
                ' Only positive euro deposits become credits. Transactions listed in
                ' ScadenziarioChiuso under the same number, site and contact are left out.
                sql = sql & vbCrLf & " AND EuroDepositi > 0"
                sql = sql & vbCrLf & " and not exists (select numerotransazione from ScadenziarioChiuso"
                sql = sql & vbCrLf & " where numerotransazione = Partitadoppia.numerotransazione and idsede = Partitadoppia.idsede and idcontatto=Partitadoppia.idcontatto)"
                ' BETWEEN includes both ends, so each window runs from its first day through its
                ' last day; StringaData supplies the date literals.
                sql = sql & vbCrLf & " AND DataTransazione BETWEEN " & StringaData(DataRifDa) & " AND " & StringaData(DataRifAl)
                cn.Execute(sql)
                ' Moves the start to the first of the next month. DataRifAl is recomputed at the
                ' top of the loop anyway, before it is used.
                DataRifDa = DateSerial(Year(DataRifDa), Month(DataRifDa) + 1, 1)
                DataRifAl = DateSerial(Year(DataRifDa), Month(DataRifDa) + 1, 0)
            Loop
        Else

            ' Single-statement path: the same credit insert, but over all entries dated after
            ' F_DataBilancio instead of month windows.
            sql = "INSERT INTO ClientiCrediti"
            sql = sql & vbCrLf & "            (IDFornitore"
            sql = sql & vbCrLf & "            ,DataEmissione"
            sql = sql & vbCrLf & "            ,ImportoDebito"
            sql = sql & vbCrLf & "            ,IdValuta"
            sql = sql & vbCrLf & "            ,ImportoDebitoVal"
            sql = sql & vbCrLf & "            ,Tassoc"
            sql = sql & vbCrLf & "            ,Descrizione"
            sql = sql & vbCrLf & "            ,IdPagamento"
            sql = sql & vbCrLf & "            ,IDBanca"
            sql = sql & vbCrLf & "            ,idProgettoRendiconto"
            sql = sql & vbCrLf & "            ,idTransazione"
            sql = sql & vbCrLf & "            ,idsede"
            sql = sql & vbCrLf & "            ,DataRegistrazione"
            sql = sql & vbCrLf & "            ,numerofattura"
            sql = sql & vbCrLf & "            ,riba"
            sql = sql & vbCrLf & "            ,Presentata"
            sql = sql & vbCrLf & "            ,Bloccata)"
            sql = sql & vbCrLf & " "
            sql = sql & vbCrLf & "      SELECT"
            sql = sql & vbCrLf & "            IdContatto"
            sql = sql & vbCrLf & "            ,DataTransazione"
            sql = sql & vbCrLf & "            ,EuroDepositi"
            sql = sql & vbCrLf & "            ,IdValuta"
            sql = sql & vbCrLf & "            ,ImportoDepositi"
            sql = sql & vbCrLf & "            ,CASE WHEN EuroDepositi =0 THEN 1 ELSE ImportoDepositi/EuroDepositi END as TassoC"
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
            sql = sql & vbCrLf & "            From Partitadoppia"
            sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
            sql = sql & vbCrLf & "            ClientiCrediti where IDFornitore =partitadoppia.IdContatto"
            sql = sql & vbCrLf & "            AND IDTransazione = partitadoppia.Idtransazione)"
            sql = sql & vbCrLf & "            AND Exists ( SELECT  C.IdContatto FROM    contatti C "
            sql = sql & vbCrLf & "                               INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
            sql = sql & vbCrLf & "                               INNER JOIN conti CO ON T.IDConto = CO.IdConto"
            sql = sql & vbCrLf & "                               WHERE (CO.IdMastro = 3)"
            sql = sql & vbCrLf & "                               AND (C.IdContatto = Partitadoppia.IdContatto)"
            sql = sql & vbCrLf & "                        )"
            sql = sql & vbCrLf & "            AND Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
            sql = sql & vbCrLf & "                         WHERE (C2.IdContatto = PartitaDoppia.IdContatto)"
            sql = sql & vbCrLf & "                        )"
            sql = sql & vbCrLf & " AND EuroDepositi > 0"
            sql = sql & vbCrLf & " and not exists (select numerotransazione from ScadenziarioChiuso"
            sql = sql & vbCrLf & " where numerotransazione = Partitadoppia.numerotransazione and idsede = Partitadoppia.idsede and idcontatto=Partitadoppia.idcontatto)"

            ' Inside this branch the IsNt test is already false, so the contact filter is always
            ' appended here.
            If Not IsNt(C_Fornitore) Then
                sql = sql & vbCrLf & " AND Partitadoppia.idcontatto =" & C_Fornitore
            End If

            ' The comparison is strict, so entries dated exactly F_DataBilancio are not loaded.
            sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(F_DataBilancio)
            cn.Execute(sql)
        End If
        ' Takes the contact's default terms. In SQL, NOT (NULL > 0) is unknown, so this update and
        ' the next two only reach rows whose IdPagamento is 0 or negative. NULL rows, including
        ' those this lookup itself sets to NULL, are left for the IS NULL update below.
        sql = "Update ClientiCrediti  Set IdPagamento = (Select IdPagamento from   Contatti  "
        sql = sql & vbCrLf & "where Contatti.idcontatto = ClientiCrediti.IdFornitore )"
        sql = sql & vbCrLf & "where not ClientiCrediti.IdPagamento >0"
        cn.Execute(sql)

        ' Missing or zero rates become 1, the same value the insert already uses when the euro
        ' amount is zero.
        sql = "Update ClientiCrediti  Set TassoC = 1"
        sql = sql & vbCrLf & "where TassoC IS NULL or TassoC =0"
        cn.Execute(sql)

        ' ImportoDebitoVal is copied into ClientiIncassi.ImportoPagamentoVal and later read into a
        ' Decimal during the split, so a NULL is replaced with 0 first.
        sql = "Update ClientiCrediti  Set ImportoDebitoVal = 0"
        sql = sql & vbCrLf & "where ImportoDebitoVal IS NULL"
        cn.Execute(sql)

        ' First fallback: the lowest IdPagamento among single-installment terms with Scadenza1 = 0
        ' whose IdTipoRimessa is not 2.
        sql = "Update ClientiCrediti  Set IdPagamento = (Select Min(IDPagamento) FROM  CondizioniPagamento"
        sql = sql & vbCrLf & " WHERE (NRrate = 1) AND (Scadenza1 = 0) And NOT CondizioniPagamento.IdTipoRimessa = 2 )"
        sql = sql & vbCrLf & "where not ClientiCrediti.IdPagamento >0"

        cn.Execute(sql)
        ' Second fallback for rows still without positive terms: the lowest IdPagamento of any
        ' shape, again excluding IdTipoRimessa 2. If no such terms exist, the subquery gives NULL.
        sql = "Update ClientiCrediti  Set IdPagamento = (Select Min(IDPagamento) FROM  CondizioniPagamento WHERE  NOT CondizioniPagamento.IdTipoRimessa = 2) "
        sql = sql & vbCrLf & "where not ClientiCrediti.IdPagamento >0"

        cn.Execute(sql)
        ' carica tutti i pagamenti
        sql = "Update ClientiCrediti  Set IdPagamento = (Select Min(IDPagamento) FROM  CondizioniPagamento WHERE NOT CondizioniPagamento.IdTipoRimessa = 2)"
        ' Catches the NULL rows that the NOT ... > 0 tests above could not reach.
        sql = sql & vbCrLf & "where   ClientiCrediti.IdPagamento IS NULL"
        cn.Execute(sql)

        ' Every fallback excludes IdTipoRimessa 2, so only terms taken from the contact can set
        ' Riba here. This step sets Riba to 1 and never resets it to 0.
        sql = "Update ClientiCrediti  Set Riba = 1 where exists (Select IdTiporimessa from   CondizioniPagamento  "
        sql = sql & vbCrLf & "where CondizioniPagamento.IDPagamento = ClientiCrediti.IdPagamento And CondizioniPagamento.IdTipoRimessa = 2)"
        cn.Execute(sql)

        ' Toglie quelle che non hanno il badge 
        sql = "Delete From  ClientiCrediti"
        ' This runs for every contact, not only C_Fornitore. It drops credits of contacts that
        ' have left CercaStatoBadge since they were loaded.
        sql = sql & vbCrLf & "   WHERE NOT  Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
        sql = sql & vbCrLf & "          WHERE (C2.IdContatto = ClientiCrediti.IdFornitore)"
        sql = sql & vbCrLf & "          )"
        cn.Execute(sql)
        ' 01 Toglie le transazioni che non esistono piu

        sql = "Delete From ClientiCrediti"
        ' Credits are purged before the ClientiIncassi orphan delete below, so installments of a
        ' credit removed here also go.
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =ClientiCrediti.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = ClientiCrediti.Idtransazione)"
        cn.Execute(sql)

        sql = "Delete From ClientiIncassi"
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =ClientiIncassi.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = ClientiIncassi.Idtransazione)"
        cn.Execute(sql)

        ' Removes installments whose IdDebito no longer has a credit after the deletes above.
        sql = "Delete From ClientiIncassi"
        sql = sql & vbCrLf & "            Where Not Exists(Select IdDebito from"
        sql = sql & vbCrLf & "            ClientiCrediti  where IdDebito =ClientiIncassi.IdDebito )"
        cn.Execute(sql)

        ' Payments are matched to the ledger on IdFornitore plus IdTransazione, the same pair used
        ' for credits and installments.
        sql = "Delete From ClientiRateIncassi"
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =ClientiRateIncassi.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = ClientiRateIncassi.Idtransazione)"
        cn.Execute(sql)
        ' 02 carica le Rate di incassi

        sql = "Update ClientiIncassi  Set ImportoPagamentoVal = 0"
        sql = sql & vbCrLf & "where ImportoPagamentoVal IS NULL "
        cn.Execute(sql)

        ' Creates one installment row, with RataNr 1 and the full credit amount, for each credit
        ' that has none yet. The LEFT JOIN keeps credits whose IdPagamento matches no terms; their
        ' NRrate comes out NULL and is set to 1 below.
        sql = "INSERT INTO ClientiIncassi"
        sql = sql & vbCrLf & "            (IdDebito"
        sql = sql & vbCrLf & "            ,IdFornitore"
        sql = sql & vbCrLf & "            ,NRrate"
        sql = sql & vbCrLf & "            ,RataNr"
        sql = sql & vbCrLf & "            ,IdData"
        sql = sql & vbCrLf & "            ,DataPagamento"
        sql = sql & vbCrLf & "            ,ImportoPagamento"
        sql = sql & vbCrLf & "            ,IdValuta"
        sql = sql & vbCrLf & "            ,ImportoPagamentoVal"
        sql = sql & vbCrLf & "            ,Tassoc"
        sql = sql & vbCrLf & "            ,IDPagamento"
        sql = sql & vbCrLf & "            ,IDBanca"
        sql = sql & vbCrLf & "            ,Pagato"
        sql = sql & vbCrLf & "            ,ImportoPagato"
        sql = sql & vbCrLf & "            ,idprogettoRendiconto"
        sql = sql & vbCrLf & "            ,idTransazione"
        sql = sql & vbCrLf & "            ,idsede"
        sql = sql & vbCrLf & "            ,Riba"
        sql = sql & vbCrLf & "            ,Bloccata"
        sql = sql & vbCrLf & "            ,Presentata"
        sql = sql & vbCrLf & "            ,numerofattura"
        sql = sql & vbCrLf & "            ,Seleziona)"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "               CC.IdDebito"
        sql = sql & vbCrLf & "              , CC.IDFornitore"
        sql = sql & vbCrLf & "              , CP.NRrate"
        sql = sql & vbCrLf & "              ,1"
        sql = sql & vbCrLf & "              , CC.DataEmissione "
        ' The due date is the issue date plus Scadenza1. It stays the issue date when the terms
        ' give no Scadenza1 or when no terms match.
        sql = sql & vbCrLf & "              , CASE WHEN CP.Scadenza1 IS NULL THEN CC.DataEmissione ELSE CC.DataEmissione + CP.Scadenza1 END AS DataScadenza"
        sql = sql & vbCrLf & "              , CC.ImportoDebito"
        sql = sql & vbCrLf & "              , CC.IdValuta"
        sql = sql & vbCrLf & "              , CC.ImportoDebitoVal"
        sql = sql & vbCrLf & "              , CC.Tassoc"
        sql = sql & vbCrLf & "              , CC.IdPagamento"
        sql = sql & vbCrLf & "              , CC.IDBanca"
        ' Pagato and ImportoPagato start at 0. The later zeros fill Bloccata, Presentata and
        ' Seleziona.
        sql = sql & vbCrLf & "              ,0"
        sql = sql & vbCrLf & "              ,0"
        sql = sql & vbCrLf & "              , CC.idProgettoRendiconto"
        sql = sql & vbCrLf & "              , CC.idTransazione"
        sql = sql & vbCrLf & "              , CC.idsede"
        sql = sql & vbCrLf & "              , CC.riba"
        sql = sql & vbCrLf & "              ,0"
        sql = sql & vbCrLf & "              ,0"
        sql = sql & vbCrLf & "              , CC.numerofattura"
        sql = sql & vbCrLf & "              ,0"
        sql = sql & vbCrLf & " FROM         ClientiCrediti AS CC "
        sql = sql & vbCrLf & "              LEFT JOIN  CondizioniPagamento AS CP ON CC.IdPagamento = CP.IDPagamento"
        sql = sql & vbCrLf & "            Where Not Exists(Select IdDebito from"
        sql = sql & vbCrLf & "            ClientiIncassi  where IDFornitore =CC.IDFornitore "
        sql = sql & vbCrLf & "            AND IdDebito = CC.IdDebito)"
        If Not IsNt(C_Fornitore) Then
            sql = sql & vbCrLf & " AND CC.IDFornitore =" & C_Fornitore
        End If

        cn.Execute(sql)


        sql = "UPDATE ClientiIncassi"
        sql = sql & vbCrLf & " SET NRrate = 1 where NRrate is null"
        cn.Execute(sql)

        sql = "UPDATE ClientiIncassi"
        ' ImportoPagatoVal is not in the insert's column list, so any NULL is set to 0 here before
        ' the split reads it into a Decimal.
        sql = sql & vbCrLf & " SET ImportoPagatoVal = 0 where ImportoPagatoVal is null"
        cn.Execute(sql)


        ' These module-level names are set before the split loop calls CalcolaData_scadenza.
        NomeTabella = "clienticrediti"
        NomeTabellaPagamento = "ClientiIncassi"
        TabRate = "ClientiRateIncassi"
        Dim Rs As Recordset = rrcd0
        ' Selects installment rows of credits with more than one installment that still have no
        ' RataNr > 1 sibling. An already split credit is therefore excluded, and a rerun does not
        ' split it twice. The keyset cursor with pessimistic locking allows Update and AddNew on
        ' this same recordset.
        sql = "Select * from ClientiIncassi where NrRate > 1 AND NOT EXISTS (Select IdDebito from ClientiIncassi C2 where C2.IdDebito = ClientiIncassi.IdDebito AND C2.RataNr > 1)"
        If Not IsNt(C_Fornitore) Then
            sql = sql & vbCrLf & " AND IDFornitore =" & C_Fornitore
        End If
        Rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim C_data As Date
        Dim C_Debito As Integer
        Dim C_CodicePagamento As Integer
        Dim C_Rate As Integer
        Dim C_ResoRata As Integer
        Dim C_Data_Pagamento As Date
        Dim C_ImportoPagamento As Decimal
        Dim C_ImportoPagamentoVal As Decimal
        Dim C_IDBanca As Double
        Dim C_Pagato As Boolean
        Dim C_PagatoVal As Boolean
        Dim C_ImportoPagato As Decimal
        Dim C_ImportoPagatoVal As Decimal
        Dim C_IdValuta As Decimal
        Dim C_IdProgettoRendiconto As Double
        Dim C_IdTransazione As Double
        Dim C_IdSede As Integer
        Dim C_numerofattura As String
        Dim C_Bloccata As Boolean
        Dim C_riba As Boolean
        Dim C_Presentata As Boolean
        Dim ImportoPagamento As Decimal
        Dim ImportoPagamentoVal As Decimal
        Dim RestoPagamento As Decimal
        Dim RestoPagamentoVal As Decimal


        Do While Not Rs.EOF
            ' Rows added by AddNew below can appear later in this keyset cursor. They carry RataNr
            ' > 1 and are skipped here.
            If Rs!RataNr > 1 Then
                Rs.MoveNext()
                Continue Do
            End If
            C_Contatto = Rs!idFornitore
            C_data = Rs!IdData
            C_Debito = Rs!idDebito
            C_CodicePagamento = Rs!idpagamento
            C_Rate = Rs!NrRate
            C_ResoRata = Rs!RataNr
            C_Data_Pagamento = Rs!DataPagamento
            C_ImportoPagamento = Rs!ImportoPagamento
            C_ImportoPagamentoVal = Rs!ImportoPagamentoVal
            C_IDBanca = Rs!IDBanca
            C_Pagato = Rs!Pagato
            C_PagatoVal = Rs!PagatoVal
            C_ImportoPagato = Rs!ImportoPagato
            C_ImportoPagatoVal = Rs!ImportoPagatoVal
            C_IdValuta = Rs!IdValuta
            C_IdProgettoRendiconto = Rs!idprogettoRendiconto
            C_IdTransazione = Rs!idTransazione
            C_IdSede = Rs!idsede
            C_numerofattura = Rs!numerofattura
            C_Bloccata = Rs!Bloccata
            C_riba = Rs!riba
            C_Presentata = Rs!Presentata

            ' Each installment is the total divided by the count and rounded to cents; the last
            ' one absorbs the rounding difference.
            ImportoPagamento = Math.Round(C_ImportoPagamento / C_Rate, 2)
            ImportoPagamentoVal = Math.Round(C_ImportoPagamentoVal / C_Rate, 2)
            ' RestoPagamento keeps the running sum already assigned, starting with the first
            ' installment.
            RestoPagamento = ImportoPagamento
            RestoPagamentoVal = ImportoPagamentoVal

            ' The existing row becomes installment 1, holding the per-installment amount, with its
            ' paid amounts reset to 0.
            Rs!NRrate = C_Rate
            Rs!RataNr = 1
            Rs!IdData = C_data
            Rs!DataPagamento = C_Data_Pagamento
            Rs!ImportoPagamento = ImportoPagamento
            Rs!ImportoPagamentoVal = ImportoPagamentoVal
            Rs!ImportoPagato = 0
            Rs!ImportoPagatoVal = 0
            Rs!IdValuta = C_IdValuta

            Rs.Update()
            ' AddNew moves the cursor to the new record. The first row's position is saved here
            ' and restored after the inner loop, so MoveNext continues from the right row.
            Dim Segno As Integer = Rs.AbsolutePosition
            For i = 2 To C_Rate
                ' Each further due date comes from CalcolaData_scadenza, given the issue date, the
                ' terms and the installment number.
                C_Data_Pagamento = CalcolaData_scadenza(C_data, C_CodicePagamento, i)


                ' Example: 100 in 3 installments gives 33.33. After i = 2 RestoPagamento is 66.66,
                ' so at i = 3 the last installment is 100 − 66.66 = 33.34 and the rows add up
                ' exactly. With 2 installments, i = 2 is already the last and gets 100 − 50 = 50.
                If i < C_Rate Then
                    RestoPagamento = RestoPagamento + ImportoPagamento
                    RestoPagamentoVal = RestoPagamentoVal + ImportoPagamentoVal
                Else

                    ImportoPagamento = C_ImportoPagamento - RestoPagamento
                    ImportoPagamentoVal = C_ImportoPagamentoVal - RestoPagamentoVal
                End If

                ' The new installment copies every attribute of the first row, so it stays tied to
                ' the same credit through IdDebito and IdTransazione.
                Rs.AddNew()
                Rs!NRrate = C_Rate
                Rs!RataNr = i
                Rs!IdData = C_data
                Rs!DataPagamento = C_Data_Pagamento
                Rs!ImportoPagamento = ImportoPagamento
                Rs!ImportoPagamentoVal = ImportoPagamentoVal
                Rs!ImportoPagato = 0
                Rs!ImportoPagatoVal = 0
                Rs!IdFornitore = C_Contatto
                Rs!IDPagamento = C_CodicePagamento
                Rs!IDBanca = C_IDBanca
                Rs!Pagato = C_Pagato
                Rs!PagatoVal = C_PagatoVal
                Rs!idprogettoRendiconto = C_IdProgettoRendiconto
                Rs!idTransazione = C_IdTransazione
                Rs!idsede = C_IdSede
                Rs!idValuta = C_IdValuta
                Rs!numerofattura = C_numerofattura
                Rs!Bloccata = C_Bloccata
                Rs!riba = C_riba
                Rs!Presentata = C_Presentata
                Rs!IdDebito = C_Debito
                Rs.Update()
            Next
            Rs.AbsolutePosition = Segno

            Rs.MoveNext()
        Loop
        Rs.Close()
        Rs = Nothing


        ' Second pass over the same date range, this time loading EuroPrelievi entries as
        ' payments.
        DataRifA = DateSerial(Year(Today()) + 1, 12, 31)
        EDataRif = Id_DataEsercizio
        DataRifDa = Id_DataEsercizio

        If IsNt(C_Fornitore) Then
            Do While DataRifDa <= DataRifA
                DataRifAl = DateSerial(Year(DataRifDa), Month(DataRifDa) + 1, 0)


                ' Loads each positive EuroPrelievi entry as a payment with IdRata and IdDebito set
                ' to 0, meaning not yet applied; IdConto is stored as IDBanca. Duplicates are
                ' checked on IdTransazione alone. This path has no IdMastro 3 test, so any badged
                ' contact's entries are loaded.
                sql = "INSERT INTO ClientiRateIncassi"
                sql = sql & vbCrLf & "            (IdRata"
                sql = sql & vbCrLf & "            ,IdDebito"
                sql = sql & vbCrLf & "            ,IdTransazione"
                sql = sql & vbCrLf & "            ,IdFornitore"
                sql = sql & vbCrLf & "            ,DataPagato"
                sql = sql & vbCrLf & "            ,ImportoPagato"
                sql = sql & vbCrLf & "            ,ImportoPagatoVal"
                sql = sql & vbCrLf & "            ,IdValuta"
                sql = sql & vbCrLf & "            ,TassoC"
                sql = sql & vbCrLf & "            ,IDBanca)"
                sql = sql & vbCrLf & " SELECT"
                sql = sql & vbCrLf & " 0"
                sql = sql & vbCrLf & " , 0"
                sql = sql & vbCrLf & " , IdTransazione"
                sql = sql & vbCrLf & " , IdContatto"
                sql = sql & vbCrLf & " , Datatransazione"
                sql = sql & vbCrLf & " , EuroPrelievi"
                sql = sql & vbCrLf & " , ImportoPrelievi"
                sql = sql & vbCrLf & " , IdValuta"
                sql = sql & vbCrLf & " ,CASE WHEN EuroPrelievi =0 then 1 ELSE  ImportoPrelievi/EuroPrelievi END as TassoC"
                sql = sql & vbCrLf & " , IdConto"
                sql = sql & vbCrLf & " FROM "
                sql = sql & vbCrLf & " Partitadoppia P"
                sql = sql & vbCrLf & " WHERE NOT Exists ("
                sql = sql & vbCrLf & "                     SELECT IdTransazione FROM ClientiRateIncassi B"
                sql = sql & vbCrLf & "                     WHERE IdTransazione = P.idTransazione)"
                sql = sql & vbCrLf & "  AND  Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
                sql = sql & vbCrLf & "          WHERE (C2.IdContatto = p.IdContatto)"
                sql = sql & vbCrLf & "          )"
                sql = sql & vbCrLf & " AND EuroPrelievi > 0"
                sql = sql & vbCrLf & " and not exists (select numerotransazione from ScadenziarioChiuso"
                sql = sql & vbCrLf & " where numerotransazione = p.numerotransazione and idsede = p.idsede and idcontatto=p.idcontatto)"


                sql = sql & vbCrLf & " AND DataTransazione BETWEEN " & StringaData(DataRifDa) & " AND " & StringaData(DataRifAl)

                cn.Execute(sql)

                DataRifDa = DateSerial(Year(DataRifDa), Month(DataRifDa) + 1, 1)
                DataRifAl = DateSerial(Year(DataRifDa), Month(DataRifDa) + 1, 0)
            Loop
        Else

            sql = "INSERT INTO ClientiRateIncassi"
            sql = sql & vbCrLf & "            (IdRata"
            sql = sql & vbCrLf & "            ,IdDebito"
            sql = sql & vbCrLf & "            ,IdTransazione"
            sql = sql & vbCrLf & "            ,IdFornitore"
            sql = sql & vbCrLf & "            ,DataPagato"
            sql = sql & vbCrLf & "            ,ImportoPagato"
            sql = sql & vbCrLf & "            ,ImportoPagatoVal"
            sql = sql & vbCrLf & "            ,IdValuta"
            sql = sql & vbCrLf & "            ,TassoC"
            sql = sql & vbCrLf & "            ,IDBanca)"
            sql = sql & vbCrLf & " SELECT"
            sql = sql & vbCrLf & " 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , IdTransazione"
            sql = sql & vbCrLf & " , IdContatto"
            sql = sql & vbCrLf & " , Datatransazione"
            sql = sql & vbCrLf & " , EuroPrelievi"
            sql = sql & vbCrLf & " , ImportoPrelievi"
            sql = sql & vbCrLf & " , IdValuta"
            sql = sql & vbCrLf & " ,CASE WHEN EuroPrelievi =0 then 1 ELSE  ImportoPrelievi/EuroPrelievi END as TassoC"
            sql = sql & vbCrLf & " , IdConto"
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " Partitadoppia P"
            sql = sql & vbCrLf & " WHERE NOT Exists ("
            sql = sql & vbCrLf & "                     SELECT IdTransazione FROM ClientiRateIncassi B"
            sql = sql & vbCrLf & "                     WHERE IdTransazione = P.idTransazione)"
            ' This path also requires the contact to own at least one row in ClientiCrediti.
            sql = sql & vbCrLf & " AND Exists (Select IdFornitore from ClientiCrediti where idFornitore = p.idcontatto )"
            sql = sql & vbCrLf & " AND  Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
            sql = sql & vbCrLf & "          WHERE (C2.IdContatto = P.IdContatto)"
            sql = sql & vbCrLf & "          )"
            sql = sql & vbCrLf & " AND EuroPrelievi > 0"

            If Not IsNt(C_Fornitore) Then
                sql = sql & vbCrLf & " AND P.idcontatto =" & C_Fornitore

            End If
            sql = sql & vbCrLf & " and not exists (select numerotransazione from ScadenziarioChiuso"
            sql = sql & vbCrLf & " where numerotransazione = p.numerotransazione and idsede = p.idsede and idcontatto=p.idcontatto)"


            ' The comparison is strict, as in the credit insert: entries dated exactly
            ' F_DataBilancio are excluded.
            sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(F_DataBilancio)

            cn.Execute(sql)

        End If
        ' Reads every still unallocated payment, oldest first within each contact, so payments are
        ' applied in date order.
        sql = "SELECT     "
        sql = sql & vbCrLf & " ID"
        sql = sql & vbCrLf & " , IdRata"
        sql = sql & vbCrLf & " , IdDebito"
        sql = sql & vbCrLf & " , IdTransazione"
        sql = sql & vbCrLf & " , IdFornitore"
        sql = sql & vbCrLf & " , DataPagato"
        sql = sql & vbCrLf & " , ImportoPagato"
        sql = sql & vbCrLf & " , ImportoPagatoVal"
        sql = sql & vbCrLf & " , IdValuta"
        sql = sql & vbCrLf & " , Tassoc"
        sql = sql & vbCrLf & " , IDBanca"

        sql = sql & vbCrLf & " FROM  ClientiRateIncassi"
        sql = sql & vbCrLf & " WHERE    "
        sql = sql & vbCrLf & " IdDebito =0"
        If Not IsNt(C_Fornitore) Then
            sql = sql & vbCrLf & " And (IdFornitore =" & C_Fornitore & ")"
        End If
        sql = sql & vbCrLf & " ORDER BY IdFornitore, DataPagato"
        Dim rsR As Recordset
        rsR = rrcd0
        rsR.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim imp As Decimal
        Dim impVal As Decimal
        Dim IdForn As Double
        Do While Not rsR.EOF
            imp = rsR!ImportoPagato
            impVal = rsR!ImportoPagatoVal
            IdForn = rsR!IdFornitore
            sql = "Select "
            sql = sql & vbCrLf & " *"
            sql = sql & vbCrLf & " FROM  ClientiIncassi"
            sql = sql & vbCrLf & " WHERE    "
            sql = sql & vbCrLf & " ((Pagato =0)"
            sql = sql & vbCrLf & " OR (ImportoPagamento>ImportoPagato))"
            sql = sql & vbCrLf & " And (IdFornitore =" & IdForn & ")"

            sql = sql & vbCrLf & " ORDER BY IdFornitore, DataPagamento, IdData"
            ' rrcd1 holds the contact's open installments, earliest due date first. The
            ' ImportoPagamento > ImportoPagato test keeps installments already marked Pagato by a
            ' partial payment eligible. rrcd1 is closed after each payment so it can be reopened
            ' for the next.
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Do While Not rrcd1.EOF
                Dim resto As Decimal
                Dim restoVal As Decimal
                resto = rrcd1!ImportoPagamento - rrcd1!ImportoPagato
                restoVal = rrcd1!ImportoPagamentoVal - rrcd1!ImportoPagatoVal


                ' When the outstanding amount covers the whole payment, the installment takes all
                ' of it. The payment is linked to it by IdDebito and IdRata, and the search ends.
                ' Pagato becomes True even if only part of the installment is settled.
                Select Case resto
                    Case Is >= imp
                        rrcd1!Pagato = True
                        rrcd1!ImportoPagato = rrcd1!ImportoPagato + imp
                        rrcd1!ImportoPagatoVal = rrcd1!ImportoPagatoVal + impVal
                        rrcd1!IdValuta = rrcd1!IdValuta
                        rrcd1!TassoC = rrcd1!TassoC
                        rrcd1!DataPagato = rsR!DataPagato
                        rrcd1.Update()
                        rsR!IdDebito = rrcd1!IdDebito
                        rsR!IdRata = rrcd1!Id

                        rsR.Update()


                        Exit Do
                    ' Otherwise the installment is settled in full, the payment is linked to it,
                    ' and the rest of imp moves on to the next installment. A later installment
                    ' overwrites the link. Example: 150 against open installments of 100 and 80
                    ' settles the first, leaves imp at 50, then adds 50 to the second and ends
                    ' linked to it.
                    Case Else
                        rrcd1!Pagato = True
                        rrcd1!ImportoPagato = rrcd1!ImportoPagato + resto
                        rrcd1!ImportoPagatoVal = rrcd1!ImportoPagatoVal + restoVal
                        rrcd1!DataPagato = rsR!DataPagato
                        rrcd1!IdValuta = rrcd1!IdValuta
                        rrcd1!TassoC = rrcd1!TassoC
                        rrcd1.Update()
                        rsR!IdDebito = rrcd1!IdDebito
                        rsR!IdRata = rrcd1!Id
                        rsR.Update()

                        Dim IdTransazione As Long
                        Dim IDFornitore As Long
                        Dim DataPagato As Date
                        Dim ImportoPagato As Decimal
                        Dim IDBanca As Long
                        Dim IdValuta As Long
                        Dim Tasso As Decimal

                        IdTransazione = rsR!IdTransazione
                        IDFornitore = rsR!IdFornitore
                        DataPagato = rsR!DataPagato
                        ImportoPagato = imp - resto
                        IDBanca = rsR!IDBanca
                        IdValuta = rsR!IdValuta
                        Tasso = rsR!Tassoc

                        imp = imp - resto
                        impVal = impVal - restoVal

                        If imp = 0 Then
                            Exit Do
                        End If

                        ' If no installment is left, the leftover becomes a new unallocated
                        ' payment row with IdDebito 0. For example, 150 against a single open 100
                        ' adds a row of 50, while the original row keeps its full ImportoPagato.
                        ' The position is restored because AddNew moves the cursor.
                        If rrcd1.AbsolutePosition = rrcd1.RecordCount Then
                            Dim SegnoIncasso As Integer = rsR.AbsolutePosition
                            rsR.AddNew()
                            rsR!IdDebito = 0
                            rsR!IdRata = 0
                            rsR!IdTransazione = IdTransazione
                            rsR!IdFornitore = IDFornitore
                            rsR!DataPagato = DataPagato
                            rsR!ImportoPagato = imp
                            rsR!ImportoPagatoVal = impVal
                            rsR!IdValuta = IdValuta
                            rsR!TassoC = Tasso
                            rsR!IDBanca = IDBanca
                            rsR.Update()
                            rsR.AbsolutePosition = SegnoIncasso

                            Exit Do
                        End If
                End Select
                rrcd1.MoveNext()
            Loop
            rrcd1.Close()

            rsR.MoveNext()
        Loop
        rsR.Close()
        rsR = Nothing


        Exit Sub
' On any runtime error, the current sql text is written through SalvaInTxtComando. Resume Next
' then continues with the statement after the one that failed, so later steps still run.
Err_carica:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
