' Copies the ledger rows of one reporting project into a working table whose name ends with
' NomePc, then fills their DareRendiconto and AvereRendiconto columns in the project's report
' currency. EsportaPrimaNota creates and empties that table, copies the qualifying partitadoppia
' rows, converts each row not already in the report currency with rates from cambiun, and rounds
' each row to two decimals. Rows are walked in NumeroTransazione and idsede order. Each time a new
' transaction starts, the previous one is rebalanced so its debits equal its credits, and
' BilanciaRendiconto does the same for the last transaction. Both procedures share the
' module-level connection cn and the recordset rrcd23, which is opened and closed around each
' query.
Partial Module PerExcel_Previsionali

    ''' <summary>
    ''' Builds the working table for project C_Progetto in four stages: copy, currency conversion
    ''' with balancing, and then direct euro copies for rows with idValuta 1001 and for projects
    ''' whose report currency id is not above 1001. Once the copy step has started, errors go to L4,
    ''' which shows the message and resumes at the following statement.
    ''' </summary>
    Private Sub EsportaPrimaNota(ByRef C_Progetto As Double, ByRef Anno As Integer)
        ' Factor that turns a row's Importo amounts into the report currency. It falls back to 1
        ' whenever no rate is found.
        Dim cambio2 As Double
        Dim ValutaUIC As String
        Dim ValutaMex1 As Double
        ' Debit total minus credit total of the previously converted transaction, used to balance
        ' it.
        Dim PrelieviC As Decimal
        ' Key (NumeroTransazione, idsede) of the last converted and saved row. These start at the
        ' Integer default of 0 and only change after a successful conversion.
        Dim NTMex, idsedemex As Integer
        Dim Depositi, Prelievi As Decimal
        ' Target currency id, taken from the project's IdValutaReport.
        Dim ValutaIncassi As Double


        ' If the table already exists, CREATE TABLE fails and the error is ignored, so the
        ' existing table is reused and then emptied below.
        On Error Resume Next
        NomeContabilità = "PartitaDoppiaBudgetValuta" + NomePc
        ' The NomePc suffix gives each distinct NomePc value its own working table, so separate
        ' runs do not share rows.
        sql = " CREATE TABLE [PartitaDoppiaBudgetValuta" & NomePc & "] ("
        sql = sql & vbCrLf & "[IDTransazione] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[NumeroTransazioneTemp] [nvarchar](50) NULL,"
        sql = sql & vbCrLf & "[NumeroTransazione] [int] NULL,"
        sql = sql & vbCrLf & "[DataTransazione] [datetime] NULL,"
        sql = sql & vbCrLf & "[IDConto] [int] NULL,"
        sql = sql & vbCrLf & "[IDContatto] [int] NULL,"
        sql = sql & vbCrLf & "[IdValuta] [int] NULL,"
        sql = sql & vbCrLf & "[ImportoDepositi] [numeric](19, 4) NULL,"
        sql = sql & vbCrLf & "[ImportoPrelievi] [numeric](19, 4) NULL,"
        sql = sql & vbCrLf & "[Description] [nvarchar](60) NULL,"
        sql = sql & vbCrLf & "[Ref_Nr] [nvarchar](50) NULL,"
        sql = sql & vbCrLf & "[EuroDepositi] [numeric](19, 4) NULL,"
        sql = sql & vbCrLf & "[EuroPrelievi] [numeric](19, 4) NULL,"
        sql = sql & vbCrLf & "[IdProgetto] [int] NULL,"
        sql = sql & vbCrLf & "[DataReport] [datetime] NULL,"
        sql = sql & vbCrLf & "[Spunta] [smallint] NULL,"
        sql = sql & vbCrLf & "[Correzione] [smallint] NULL,"
        sql = sql & vbCrLf & "[Definito] [smallint] NULL,"
        sql = sql & vbCrLf & "[IdSede] [int] NULL,"
        sql = sql & vbCrLf & "[IdProgettoAdmin] [int] NULL,"
        sql = sql & vbCrLf & "[ComodoAutoNumberSede] [int] NULL,"
        sql = sql & vbCrLf & "[idSedeLocale] [int] NULL,"
        sql = sql & vbCrLf & "[idprogettorendiconto] [int] NULL,"
        sql = sql & vbCrLf & "[idgruppo] [int] NULL,"
        sql = sql & vbCrLf & "[SezIva] [int] NULL,"
        sql = sql & vbCrLf & "[TipoIva] [nvarchar](2) NULL,"
        sql = sql & vbCrLf & "[NumeroFattura] [int] NULL,"
        sql = sql & vbCrLf & "[NumeroFatturaAcquisto] [nvarchar](15) NULL,"
        sql = sql & vbCrLf & "[DataFattura] [datetime] NULL,"
        sql = sql & vbCrLf & "[TraIva] [int] NULL,"
        sql = sql & vbCrLf & "[Aliquota] [float] NULL,"
        sql = sql & vbCrLf & "[QuotaDeduzione] [float] NULL,"
        sql = sql & vbCrLf & "[TassoCambio] [float] NULL,"
        sql = sql & vbCrLf & "[IdSedeCompetenza] [int] NULL,"
        sql = sql & vbCrLf & "[IdSedeAmm] [int] NULL,"
        sql = sql & vbCrLf & "[EuroDepositiInforEuro] [Decimal] (18,2)  NULL,"
        sql = sql & vbCrLf & "[EuroPrelieviInforEuro] [Decimal] (18,2)  NULL,"
        sql = sql & vbCrLf & "[EuroDepositiUic] [Decimal] (18,2)  NULL,"
        sql = sql & vbCrLf & "[EuroPrelieviUic] [Decimal] (18,2)  NULL,"
        sql = sql & vbCrLf & "[EuroCont] [Decimal] (18,2)  NULL,"
        sql = sql & vbCrLf & "[eurobilancio] [Decimal] (18,2)  NULL,"
        sql = sql & vbCrLf & "[EuroReport] [Decimal] (18,2)  NULL,"
        ' The NOT NULL columns carry defaults because the INSERT below does not name them, so new
        ' rows receive 0 there.
        sql = sql & vbCrLf & "[Seleziona] [bit] NOT NULL DEFAULT (0),"
        sql = sql & vbCrLf & "[DiffCambioInforEuro] [decimal](18, 2) NOT NULL DEFAULT (0),"
        sql = sql & vbCrLf & "[DiffCambioUic] [decimal](18, 2) NOT NULL DEFAULT (0),"
        sql = sql & vbCrLf & "[badge] [nvarchar](20) NULL,"
        sql = sql & vbCrLf & "[IsoValuta] [nvarchar](5) NULL,"
        sql = sql & vbCrLf & "[DareRendiconto] [numeric](19, 4) NULL,"
        sql = sql & vbCrLf & "[AvereRendiconto] [numeric](19, 4) NULL,"
        sql = sql & vbCrLf & "[EuroDepositiCmp] [numeric](19, 4) NULL,"
        sql = sql & vbCrLf & "[EuroPrelieviCmp] [numeric](19, 4) NULL,"
        sql = sql & vbCrLf & "[DiffCambioCmp] [decimal](18, 2) NOT NULL DEFAULT (0)"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)


' Runs on every call, so only rows for the current project are present. Because the handler is set
' after the label, an error in this delete sends control back to L0 to run it again.
L0:     sql = "delete  FROM PartitaDoppiaBudgetValuta" & NomePc & " "
        On Error GoTo L0
        cn.Execute(sql)


        ' Copies rows of project C_Progetto whose account has idmastro 4 or 1. It excludes every
        ' row of any transaction, matched on NumeroTransazione and idsede, that also has a line on
        ' one of the accounts returned by Id_contoChiusuraE, Id_contoChiusuraP or
        ' Id_contoApertura. DareRendiconto and AvereRendiconto start at 0.
        sql = "INSERT INTO PartitaDoppiaBudgetValuta" & NomePc & " "
        sql = sql & vbCrLf & " (NumeroTransazioneTemp, NumeroTransazione,  DataTransazione,  IDConto,  IDContatto,  IdValuta,  ImportoDepositi,  ImportoPrelievi,  Description,"
        sql = sql & vbCrLf & " Ref_Nr,  EuroDepositi,  EuroPrelievi,  DareRendiconto,AvereRendiconto,IdProgetto,  DataReport,    DataFattura,  numerofatturaacquisto,  IdSede,  Idsedeamm,  Idsedecompetenza,  IdProgettoAdmin,  idprogettorendiconto,  idgruppo)"
        sql = sql & vbCrLf & " SELECT     NumeroTransazioneTemp,  NumeroTransazione,  DataTransazione,  IDConto,  IDContatto,  IdValuta,  ImportoDepositi,  ImportoPrelievi,  Description,  Ref_Nr,"
        sql = sql & vbCrLf & " eurodepositi ,  europrelievi, 0,0, idprogetto,  DataReport,    DataFattura,  numerofatturaacquisto,  idsede,  Idsedeamm,  Idsedecompetenza,  IdProgettoAdmin, idProgettoRendiconto, Idgruppo"
        sql = sql & vbCrLf & " From partitadoppia P "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " exists (select idconto from conti c where  C.idconto= P.idconto  "
        sql = sql & vbCrLf & " and (c.idmastro = 4 or c.idmastro = 1) "
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " and (P.idprogettorendiconto = " & C_Progetto & ") "
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " )))  "
        On Error GoTo L4
        cn.Execute(sql)

        ' Rows with idValuta 1001 copy their euro amounts into the InforEuro columns, with a rate
        ' of 1.
        sql = "update PartitaDoppiaBudgetValuta" & NomePc & ""
        sql = sql & vbCrLf & " set EuroDepositiInforEuro = eurodepositi, EuroPrelieviInforEuro= europrelievi, tassocambio = 1"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & "  idValuta = 1001 "
        cn.Execute(sql)


        On Error Resume Next
        ' Makes the Importo columns of idValuta 1001 rows equal to their euro columns before any
        ' conversion reads them.
        sql = "update PartitaDoppiaBudgetValuta" & NomePc & ""
        sql = sql & vbCrLf & " set ImportoDepositi = eurodepositi, ImportoPrelievi= europrelievi, tassocambio = 1"
        sql = sql & vbCrLf & " where   idValuta = 1001 "
        cn.Execute(sql)


        ' Runs only when the project's report currency id is above 1001. The id filter limits the
        ' loop to the project rows that match C_Progetto.
        sql = " select * from progetti where idValutareport > 1001 and id = " & C_Progetto
        rrcd10.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rrcd10.EOF
            ValutaIncassi = rrcd10!IdValutaReport

            With rrcd1
                ' Each distinct currency in the project's rows gets its ISO code from F_ValutaIso.
                ' Single quotes are doubled so the code stays a valid SQL literal.
                sql = "select idValuta From PartitaDoppiaBudgetValuta" & NomePc & ""
                sql = sql & vbCrLf & " where  "
                sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto & ")  "
                sql = sql & vbCrLf & " group by idValuta"
                On Error GoTo L4
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                Do While Not .EOF

                    sql = vbCrLf & " update  PartitaDoppiaBudgetValuta" & NomePc & " set isoValuta = '" & Replace(F_ValutaIso(!IdValuta), "'", "''") & "'"
                    sql = sql & vbCrLf & " where  "
                    sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto & ")  "

                    sql = sql & vbCrLf & " and idValuta = " & !IdValuta
                    cn.Execute(sql)
                    .MoveNext()
                Loop
                .Close()
            End With

            On Error Resume Next
            sql = "update PartitaDoppiaBudgetValuta" & NomePc & ""
            sql = sql & vbCrLf & " set ImportoDepositi = eurodepositi, ImportoPrelievi= europrelievi, tassocambio = 1"
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto & ")  "
            sql = sql & vbCrLf & " and idValuta = 1001 "
            cn.Execute(sql)

            ' Rows already in the report currency need no conversion, so their Importo amounts
            ' become the Rendiconto amounts unchanged.
            sql = "update PartitaDoppiaBudgetValuta" & NomePc & ""
            sql = sql & vbCrLf & " set DareRendiconto =ImportoDepositi  , AvereRendiconto=ImportoPrelievi ,tassocambio= 1 "
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto & ")  "
            sql = sql & vbCrLf & " and  idValuta = " & ValutaIncassi
            cn.Execute(sql)

            ' Only rows in other currencies are converted. Ordering by NumeroTransazione and
            ' idsede keeps each transaction's rows adjacent, and the balancing relies on that to
            ' detect where a transaction ends.
            sql = "SELECT * FROM PartitaDoppiaBudgetValuta" & NomePc & " where not idValuta =" & ValutaIncassi
            sql = sql & vbCrLf & " and  idprogettorendiconto = " & C_Progetto & " ORDER BY NumeroTransazione, idsede"
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do While Not rrcd1.EOF
                ' A row for which IsNt holds on both amounts is skipped entirely and does not
                ' change NTMex or idsedemex.
                If IsNt(rrcd1!importodepositi) And IsNt(rrcd1!importoprelievi) Then
                    GoTo LZ3
                End If
                ' The row belongs to the transaction already being converted, so balancing is
                ' deferred until that transaction ends.
                If rrcd1!numerotransazione = NTMex And rrcd1!idsede = idsedemex Then
                    GoTo LZ4
                End If
                ' A new transaction has begun, so the previous one is balanced now. Its rows were
                ' already saved through Cn_rrcd1Update, which lets these SUM queries see their
                ' converted values.
                If Not IsNt(NTMex) And Not IsNt(idsedemex) Then
                    TblInput = "select "
                    TblInput = TblInput & " sum(DareRendiconto) as dare,"
                    TblInput = TblInput & " sum(AvereRendiconto) as avere"
                    TblInput = TblInput & " from PartitaDoppiaBudgetValuta" & NomePc & " "
                    TblInput = TblInput & " where "
                    TblInput = TblInput & " NumeroTransazione = " & NTMex
                    TblInput = TblInput & " and idsede = " & idsedemex
                    rrcd23.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    PrelieviC = Nothing
                    If Not rrcd23.EOF Then
                        PrelieviC = rrcd23!dare - rrcd23!avere
                    End If

                    If IsNt(PrelieviC) Then
                        rrcd23.Close()
                    Else
                        rrcd23.Close()
                        TblInput = "select idtransazione, "
                        ' The difference is taken from DareRendiconto and AvereRendiconto and
                        ' booked into the same columns of a single row. A negative value means
                        ' credits exceed debits, so its absolute value is added to the row with
                        ' the smallest positive DareRendiconto. Example: dare 100.00 and avere
                        ' 100.03 give -0.03, and that row's DareRendiconto grows by 0.03.
                        If PrelieviC < 0 Then
                            TblInput = TblInput & " *"


                            TblInput = TblInput & " from PartitaDoppiaBudgetValuta" & NomePc & " "
                            TblInput = TblInput & " where "
                            TblInput = TblInput & " NumeroTransazione = " & NTMex
                            TblInput = TblInput & " and idsede = " & idsedemex

                            TblInput = TblInput & " and DareRendiconto > 0"
                            TblInput = TblInput & " order by DareRendiconto "
                            rrcd23.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                            ' If no row of the transaction has a positive DareRendiconto, the
                            ' difference is left unbooked.
                            If rrcd23.EOF = False Then
                                rrcd23.MoveFirst()
                                rrcd23("DareRendiconto").Value += (PrelieviC * -1)
                                Cn_rrcd1Update(rrcd23)

                            End If

                        Else

                            ' A zero or positive difference is added to the row with the smallest
                            ' positive AvereRendiconto. Example: dare 50.02 and avere 50.00 add 0.02
                            ' there. A zero difference writes the value back unchanged.
                            TblInput = TblInput & " *"

                            TblInput = TblInput & " from PartitaDoppiaBudgetValuta" & NomePc & " "
                            TblInput = TblInput & " where "
                            TblInput = TblInput & " NumeroTransazione = " & NTMex
                            TblInput = TblInput & " and idsede = " & idsedemex

                            TblInput = TblInput & " and AvereRendiconto > 0"
                            TblInput = TblInput & " order by AvereRendiconto "
                            rrcd23.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                            If rrcd23.EOF = False Then
                                rrcd23.MoveFirst()
                                rrcd23("AvereRendiconto").Value += (PrelieviC)
                                Cn_rrcd1Update(rrcd23)
                            End If

                        End If

                        rrcd23.Close()
                    End If


                End If

LZ4:
                ValutaMex1 = rrcd1!IdValuta

                If rrcd1.Fields!IdValuta.Value = ValutaIncassi Then
                    cambio2 = 1
                Else
                    ' With a USD report currency, a single rate is used: the row currency's Tasso,
                    ' which the amounts are later divided by.
                    ValutaUIC = F_ValutaIso(ValutaIncassi)

                    If LCase(ValutaUIC) Like "usd" Then

                        ' Picks the cambiun rates for the row's currency. The descending order on
                        ' Inizio makes the first record the latest one starting before the chosen
                        ' date.
                        TblInput = "SELECT   Inizio, Fine, IdProgetto, "
                        TblInput = TblInput & " Tasso, TassoCalcolato"
                        TblInput = TblInput & " FROM cambiun where"
                        TblInput = TblInput & " isoValuta like '" & Replace(LCase(F_ValutaIso(rrcd1!IdValuta)), "'", "''") & "'"


                        ' Uses DataFattura when IsNt does not hold for it, and DataTransazione
                        ' otherwise.
                        If Not IsNt(rrcd1!DataFattura) Then

                            TblInput = TblInput & " and Inizio < " & MinoreStringaData(rrcd1!DataFattura)
                        Else
                            TblInput = TblInput & " and Inizio < " & MinoreStringaData(rrcd1!dataTransazione)
                        End If
                        TblInput = TblInput & " order by inizio desc"
                        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        ' If there is no rate record or its Tasso fails the IsNt check, cambio2
                        ' becomes 1, so the amounts are only rounded.
                        If Not rrcd0.EOF AndAlso Not IsNt(rrcd0!Tasso) Then
                            cambio2 = rrcd0!Tasso
                        Else
                            cambio2 = 1
                        End If
                        rrcd0.Close()

                        If IsNt(cambio2) Then
                            cambio2 = 1
                        End If
                    Else

                        ' For any other report currency, a cross factor is built. First comes 1
                        ' divided by the row currency's Tasso.
                        TblInput = "SELECT   Inizio, Fine, IdProgetto, "
                        TblInput = TblInput & " Tasso, TassoCalcolato"
                        TblInput = TblInput & " FROM cambiun where"
                        TblInput = TblInput & " isoValuta like '" & Replace(LCase(F_ValutaIso(rrcd1!IdValuta)), "'", "''") & "'"


                        If Not IsNt(rrcd1!DataFattura) Then

                            TblInput = TblInput & " and Inizio < " & MinoreStringaData(rrcd1!DataFattura)
                        Else
                            TblInput = TblInput & " and Inizio < " & MinoreStringaData(rrcd1!dataTransazione)
                        End If
                        TblInput = TblInput & " order by inizio desc"
                        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If Not rrcd0.EOF AndAlso Not IsNt(rrcd0!Tasso) Then
                            cambio2 = 1 / rrcd0!Tasso
                        Else
                            cambio2 = 1
                        End If
                        rrcd0.Close()

                        If IsNt(cambio2) Then
                            cambio2 = 1
                        End If


                        ' This factor is then multiplied by the report currency's Tasso. Example:
                        ' row Tasso 20 and report Tasso 0.9 give cambio2 0.05 × 0.9 = 0.045, so
                        ' Depositi 1000 becomes DareRendiconto 45.00.
                        TblInput = "SELECT   Inizio, Fine, IdProgetto, "
                        TblInput = TblInput & " Tasso, TassoCalcolato"
                        TblInput = TblInput & " FROM cambiun where"
                        TblInput = TblInput & " isoValuta like '" & Replace(LCase(F_ValutaIso(ValutaIncassi)), "'", "''") & "'"


                        If Not IsNt(rrcd1!DataFattura) Then

                            TblInput = TblInput & " and Inizio < " & MinoreStringaData(rrcd1!DataFattura)
                        Else
                            TblInput = TblInput & " and Inizio < " & MinoreStringaData(rrcd1!dataTransazione)
                        End If
                        TblInput = TblInput & " order by inizio desc"
                        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        ' If the report currency has no rate record, cambio2 is reset to 1, and
                        ' the factor from the row currency is dropped as well.
                        If Not rrcd0.EOF Then
                            cambio2 = cambio2 * rrcd0!Tasso
                        Else
                            cambio2 = 1
                        End If
                        rrcd0.Close()

                        If IsNt(cambio2) Then
                            cambio2 = 1
                        End If
                    End If


                End If

                If Not IsNt(cambio2) Then

                    If Not IsNt(rrcd1!importoprelievi) Then
                        Prelievi = rrcd1!importoprelievi
                    Else
                        Prelievi = 0
                    End If
                    If Not IsNt(rrcd1!importodepositi) Then
                        Depositi = rrcd1!importodepositi
                    Else
                        Depositi = 0
                    End If
                    If IsNt(cambio2) Then

                    Else

                        ' In the USD branch, cambio2 is the row currency's Tasso itself, so
                        ' amounts are divided by it. Example: Tasso 20 and Prelievi 1000 give
                        ' AvereRendiconto 50.00 and TassoCambio 0.05.
                        If LCase(F_ValutaIso(ValutaIncassi)) = "usd" Then
                            ' Each row is rounded to 2 decimals on its own, with
                            ' round-half-to-even by default. Because of this, a transaction's
                            ' converted debits and credits can differ by a few cents, and that
                            ' difference is absorbed when the transaction is balanced.
                            rrcd1!AvereRendiconto = Math.Round(Prelievi / cambio2, 2)
                            rrcd1!Darerendiconto = Math.Round(Depositi / cambio2, 2)
                            ' In both branches, TassoCambio stores the reciprocal of cambio2. In
                            ' the cross-rate example, 1 / 0.045 ≈ 22.2222.
                            rrcd1!TassoCambio = 1 / cambio2
                        Else


                            rrcd1!AvereRendiconto = Math.Round(Prelievi * cambio2, 2)
                            rrcd1!Darerendiconto = Math.Round(Depositi * cambio2, 2)
                            rrcd1!TassoCambio = 1 / cambio2


                        End If


                    End If
                    ' The row is saved before its key is recorded, so the later SUM for this
                    ' transaction includes it.
                    Cn_rrcd1Update(rrcd1)
                    ' Remembers this row's transaction so the next row can tell whether a new one
                    ' has begun.
                    NTMex = rrcd1!numerotransazione
                    idsedemex = rrcd1!idsede
                End If
LZ3:

                rrcd1.MoveNext()
            Loop
            rrcd1.Close()
            ' The last transaction has no following one to trigger its balancing.
            If Not IsNt(NTMex) And Not IsNt(idsedemex) Then BilanciaRendiconto(NTMex, idsedemex)

            rrcd10.MoveNext()
        Loop
' Closes the shared recordsets through Close_rrcd before the final updates.
L2:     Close_rrcd()

        ' Every row with idValuta 1001, in any project, takes its euro amounts as Rendiconto
        ' amounts. This replaces any converted or balanced values written above for such rows.
        sql = "update PartitaDoppiaBudgetValuta" & NomePc & ""
        sql = sql & vbCrLf & " set EuroDepositiInforEuro = eurodepositi, EuroPrelieviInforEuro= europrelievi, tassocambio = 1"
        sql = sql & vbCrLf & " , darerendiconto = eurodepositi, avererendiconto= europrelievi"
        sql = sql & vbCrLf & " where   idValuta = 1001 "
        cn.Execute(sql)

        ' Projects whose report currency id is not above 1001 get no conversion or balancing.
        ' Their rows take the euro amounts directly. A NULL idValutaReport makes the condition
        ' unknown under SQL rules, so those projects are not selected.
        sql = " select * from progetti where not idValutareport > 1001 "
        rrcd10.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rrcd10.EOF
            sql = "update PartitaDoppiaBudgetValuta" & NomePc & " set"
            sql = sql & vbCrLf & "  darerendiconto = eurodepositi, avererendiconto= europrelievi"
            sql = sql & vbCrLf & " where   idprogettorendiconto = " & rrcd10!id
            cn.Execute(sql)
            rrcd10.MoveNext()
        Loop
        Close_rrcd()

        ' Keeps normal flow from falling into the L4 handler.
        Exit Sub
        Resume L2
' Shows the error text and continues with the statement after the one that failed.
L4:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Balances one transaction (NT, idsede) by adding the gap between its Rendiconto totals to a
    ''' single row, using the same rule as the inline balancing. Example: dare 200.00 and avere
    ''' 200.01 give -0.01, so the row with the smallest positive DareRendiconto grows by 0.01.
    ''' </summary>
    Private Sub BilanciaRendiconto(ByVal NT As Integer, ByVal idsede As Integer)
        Dim Differenza As Decimal
        Dim Colonna As String
        ' Shared FROM and WHERE text, so both queries address exactly the rows of the same
        ' transaction.
        Dim Filtro As String = " from PartitaDoppiaBudgetValuta" & NomePc & " where NumeroTransazione = " & NT & " and idsede = " & idsede
        rrcd23.Open("select sum(DareRendiconto) as dare, sum(AvereRendiconto) as avere" & Filtro, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd23.EOF Then
            ' If the query returns no record, Differenza stays 0. Credits are then chosen and 0 is
            ' added, leaving the row unchanged.
            Differenza = rrcd23!dare - rrcd23!avere
        End If
        rrcd23.Close()
        ' A negative difference goes to DareRendiconto, otherwise to AvereRendiconto.
        If Differenza < 0 Then Colonna = "DareRendiconto" Else Colonna = "AvereRendiconto"
        ' Only rows with a positive value in the chosen column qualify. The ascending order makes
        ' the first record the smallest such value.
        rrcd23.Open("select *" & Filtro & " and " & Colonna & " > 0 order by " & Colonna, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd23.EOF = False Then
            rrcd23.MoveFirst()
            ' Math.Abs lets both cases add a positive amount: a debit shortfall is added to
            ' debits, and a surplus is added to credits.
            rrcd23(Colonna).Value += Math.Abs(Differenza)
            Cn_rrcd1Update(rrcd23)
        End If
        rrcd23.Close()
    End Sub


End Module
