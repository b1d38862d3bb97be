' Writes the carried-over currency balances of project Id_Progetto into the Excel sheet MyXl and
' works out an exchange rate from them. CaricaRiportiPrecedenti sums ledger movements for one
' currency, first for the groups labelled "Cassa" and then for those labelled "Banca". It writes
' them as two rows and adds an "Esistenza Iniziale" total row, then an "Acquisto Valuta" row and a
' "Totale Disp.Valuta" row built from the current record of rrcd1. Its ByRef arguments return the
' row cursor, the period start, the running totals and the rate to the caller. TassoPrecedente
' supplies the starting rate, and rrcd1 must already be on a record before the call.
Imports ADODB

Partial Module GestionecambiProgetto

    '********************************************************************************
    ' CaricaRiportiPrecedenti 
    '********************************************************************************
    Private Sub CaricaRiportiPrecedenti(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Valuta As Double, ByRef TassoCalcolato As Decimal, ByRef grossbirr As Decimal, ByRef netTransferred As Decimal, ByRef Rig As Integer)
        ' Column index of the cell being written: 1 date, 2 currency, 3 label, 4-5 balance in
        ' currency and euro, 7-8 inflows, 10-11 outflows. Columns 6, 9 and 12 hold the ratio of
        ' the two columns to their left.
        Dim numprog As Integer
        ' When no ledger table name has been set, the queries read from the "Partitadoppia" table.
        ' The name is put straight into the SQL text below.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        ' Gives TassoCalcolato a starting value taken from the direct rate in force before the
        ' current rrcd1 date. It keeps that value unless the balance totals further down pass
        ' their check and replace it with their own ratio.
        TassoCalcolato = TassoPrecedente(C_Valuta, rrcd1.Fields("iddate").Value)

        ' Clamping keeps the TmpCambi row written below from ever having Inizio later than Fine.
        If DataInizio > DataFine Then
            DataInizio = DataFine
        End If

        sql = " SELECT"
        ' With no GROUP BY, this aggregate query always returns exactly one row. When nothing
        ' matches, that row holds null sums, so the fields below can be read without an EOF check.
        sql = sql & vbCrLf & " SUM( ImportoDepositi - ImportoPrelievi ) AS saldoValuta,"
        sql = sql & vbCrLf & " SUM( EuroDepositi - EuroPrelievi  ) AS SaldoEuro,"
        sql = sql & vbCrLf & " SUM( ImportoDepositi  ) AS EntrateValuta,"
        sql = sql & vbCrLf & " SUM( ImportoPrelievi ) AS UsciteValuta,"
        sql = sql & vbCrLf & " SUM( EuroDepositi) AS EntrateEuro,"
        sql = sql & vbCrLf & " SUM( EuroPrelievi  ) AS UsciteEuro"
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & " GruppiCogeRiclCee "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi "
        sql = sql & vbCrLf & " AND GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " " & NomeContabilità & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo"
        sql = sql & vbCrLf & " WHERE "
        ' This query covers codes starting C.IV.2 or C.IV.3, and its row is labelled "Cassa". The
        ' second query covers C.IV.1, labelled "Banca".
        sql = sql & vbCrLf & " ((GruppiCogeRiclCee.IDmacro = 1) AND ((IdCodice LIKE N'C.IV.2%') or (IdCodice LIKE N'C.IV.3%')))"

        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & " IdValuta = " & C_Valuta
        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " AND ("
        ' DateSerial rolls an overflowing day over into the next month, so the last day of a month
        ' becomes the first of the following one. Only movements reported on the day after DataDef
        ' are summed.
        sql = sql & vbCrLf & " DataReport = " & StringaData(DateSerial(DateAndTime.Year(DataDef), DateAndTime.Month(DataDef), DateAndTime.Day(DataDef) + 1))
        sql = sql & vbCrLf & ") "
        ' The EXISTS is not tied to the outer row, so it is all or nothing. If the ledger has no
        ' row on the Id_contoApertura account for this project and currency, nothing matches and
        ' the sums come back null.
        sql = sql & vbCrLf & " AND exists "
        sql = sql & vbCrLf & " (select idconto  "
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & " " & NomeContabilità & " "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto
        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & " IdValuta = " & C_Valuta
        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & " Idconto = " & Id_contoApertura() ' conto apertura
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " ) "

        ' From here any runtime error jumps to Errori, which closes the open recordsets and passes
        ' the error on to the caller, so no further rows or rates are written.
        On Error GoTo Errori
        rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Both ByRef totals are reset, so whatever the caller passed in is discarded. From here on
        ' they hold only this call's cash balance, then cash plus bank, then those plus the
        ' purchase.
        grossbirr = 0
        netTransferred = 0
        If Not IsNt(rrcd3.Fields("saldoValuta").Value) Then
            grossbirr = rrcd3.Fields("saldoValuta").Value
        End If

        If Not IsNt(rrcd3.Fields("saldoeuro").Value) Then
            netTransferred = rrcd3.Fields("saldoeuro").Value
        End If
        ' Rig is the caller's sheet row cursor. Each labelled row moves it on by one, so a normal
        ' return leaves it five rows further on, at the "Totale Disp.Valuta" row.
        Rig = Rig + 1
        numprog = 1

        MyXl.Application.Cells(Rig, numprog).Select()
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = DataFine

        numprog = 2

        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = DesValuta(C_Valuta)
        numprog = 3
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        MyXl.Application.Cells(Rig, numprog).Value = "Cassa"
        numprog = 4
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        ' Columns 4 and 5 get zeros first so the row still holds numbers if the loop writes
        ' nothing. The "Esistenza Iniziale" row later adds these cells.
        MyXl.Application.Cells(Rig, numprog).Value = 0
        numprog = 5
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        MyXl.Application.Cells(Rig, numprog).Value = 0

        ' Because the query above returns a single row, this loop runs once.
        Do While Not rrcd3.EOF
            numprog = 4
            MyXl.Application.Cells(Rig, numprog).Font.Bold = False
            MyXl.Application.Cells(Rig, numprog).Value = rrcd3.Fields("saldoValuta").Value

            numprog = 5
            MyXl.Application.Cells(Rig, numprog).Font.Bold = False
            MyXl.Application.Cells(Rig, numprog).Value = rrcd3.Fields("saldoeuro").Value


            numprog = 6
            MyXl.Application.Cells(Rig, numprog).Font.Bold = True
            If Not IsNt(rrcd3.Fields("saldoeuro").Value) Then
                ' Only a null euro balance is guarded here. Example: 1000 in currency against 40
                ' euro gives 25.00000.
                MyXl.Application.Cells(Rig, numprog).Value = Math.Round(rrcd3.Fields("saldoValuta").Value / rrcd3.Fields("saldoeuro").Value, 5)
            End If

            numprog = 7
            MyXl.Application.Cells(Rig, numprog).Font.Bold = False
            MyXl.Application.Cells(Rig, numprog).Value = rrcd3.Fields("EntrateValuta").Value

            numprog = 8
            MyXl.Application.Cells(Rig, numprog).Font.Bold = False
            MyXl.Application.Cells(Rig, numprog).Value = rrcd3.Fields("entrateeuro").Value

            numprog = 9
            MyXl.Application.Cells(Rig, numprog).Font.Bold = True
            ' The test reads the euro inflow cell just written rather than the recordset field.
            ' Column 9 becomes column 7 divided by column 8.
            If Not IsNt(MyXl.Application.Cells(Rig, numprog - 1).Value) Then
                MyXl.Application.Cells(Rig, numprog).Value = Math.Round((MyXl.Application.Cells(Rig, numprog - 2).Value) / (MyXl.Application.Cells(Rig, numprog - 1).Value), 5)
            End If

            numprog = 10
            MyXl.Application.Cells(Rig, numprog).Font.Bold = False
            MyXl.Application.Cells(Rig, numprog).Value = rrcd3.Fields("usciteValuta").Value

            numprog = 11
            MyXl.Application.Cells(Rig, numprog).Font.Bold = False
            MyXl.Application.Cells(Rig, numprog).Value = rrcd3.Fields("usciteeuro").Value

            numprog = 12
            MyXl.Application.Cells(Rig, numprog).Font.Bold = True
            If Not IsNt(MyXl.Application.Cells(Rig, numprog - 1).Value) Then
                MyXl.Application.Cells(Rig, numprog).Value = Math.Round((MyXl.Application.Cells(Rig, numprog - 2).Value) / (MyXl.Application.Cells(Rig, numprog - 1).Value), 5)
            End If


            rrcd3.MoveNext()
        Loop


        rrcd3.Close()

        sql = " SELECT"
        sql = sql & vbCrLf & " SUM( ImportoDepositi - ImportoPrelievi ) AS saldoValuta,"
        sql = sql & vbCrLf & " SUM( EuroDepositi - EuroPrelievi  ) AS SaldoEuro,"
        sql = sql & vbCrLf & " SUM( ImportoDepositi  ) AS EntrateValuta,"
        sql = sql & vbCrLf & " SUM( ImportoPrelievi ) AS UsciteValuta,"
        sql = sql & vbCrLf & " SUM( EuroDepositi) AS EntrateEuro,"
        sql = sql & vbCrLf & " SUM( EuroPrelievi  ) AS UsciteEuro"
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & " GruppiCogeRiclCee "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi "
        sql = sql & vbCrLf & " AND GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " " & NomeContabilità & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo"
        sql = sql & vbCrLf & " WHERE "
        ' Same filters as the cash query, but restricted to codes starting C.IV.1.
        sql = sql & vbCrLf & " ((GruppiCogeRiclCee.IDmacro = 1) AND ((IdCodice LIKE N'C.IV.1%') ))"

        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & " IdValuta = " & C_Valuta
        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & " DataReport = " & StringaData(DateSerial(DateAndTime.Year(DataDef), DateAndTime.Month(DataDef), DateAndTime.Day(DataDef) + 1))
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " AND exists "
        sql = sql & vbCrLf & " (select idconto  "
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & " " & NomeContabilità & " "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto
        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & " IdValuta = " & C_Valuta
        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & " Idconto = " & Id_contoApertura() ' conto apertura
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " ) "

        ' With GROUP BY, a query that matches nothing returns no row at all, hence the EOF checks
        ' below. It groups on the single filtered project, so there is at most one row.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " idprogettorendiconto "

        rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd3.EOF AndAlso Not IsNt(rrcd3.Fields("saldoValuta").Value) Then
            ' These additions make grossbirr and netTransferred hold the cash and bank balances
            ' together.
            grossbirr = grossbirr + rrcd3.Fields("saldoValuta").Value
        End If

        If Not rrcd3.EOF AndAlso Not IsNt(rrcd3.Fields("saldoeuro").Value) Then
            netTransferred = netTransferred + rrcd3.Fields("saldoeuro").Value
        End If

        Rig = Rig + 1
        numprog = 1

        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = DataFine

        numprog = 2

        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = DesValuta(C_Valuta)
        numprog = 3
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        MyXl.Application.Cells(Rig, numprog).Value = "Banca "
        numprog = 4
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        MyXl.Application.Cells(Rig, numprog).Value = 0
        numprog = 5
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        ' As on the cash row, the zeros stay in columns 4 and 5 when the bank query returns no
        ' row.
        MyXl.Application.Cells(Rig, numprog).Value = 0

        Do While Not rrcd3.EOF
            numprog = 4
            MyXl.Application.Cells(Rig, numprog).Font.Bold = False
            MyXl.Application.Cells(Rig, numprog).Value = rrcd3.Fields("saldoValuta").Value

            numprog = 5
            MyXl.Application.Cells(Rig, numprog).Font.Bold = False
            MyXl.Application.Cells(Rig, numprog).Value = rrcd3.Fields("saldoeuro").Value


            numprog = 6
            MyXl.Application.Cells(Rig, numprog).Font.Bold = True
            If Not IsNt(rrcd3.Fields("saldoeuro").Value) Then
                MyXl.Application.Cells(Rig, numprog).Value = Math.Round(rrcd3.Fields("saldoValuta").Value / rrcd3.Fields("saldoeuro").Value, 5)
            End If

            numprog = 7
            MyXl.Application.Cells(Rig, numprog).Font.Bold = False
            MyXl.Application.Cells(Rig, numprog).Value = rrcd3.Fields("EntrateValuta").Value

            numprog = 8
            MyXl.Application.Cells(Rig, numprog).Font.Bold = False
            MyXl.Application.Cells(Rig, numprog).Value = rrcd3.Fields("entrateeuro").Value

            numprog = 9
            MyXl.Application.Cells(Rig, numprog).Font.Bold = True
            If Not IsNt(MyXl.Application.Cells(Rig, numprog - 1).Value) Then
                MyXl.Application.Cells(Rig, numprog).Value = Math.Round((MyXl.Application.Cells(Rig, numprog - 2).Value) / (MyXl.Application.Cells(Rig, numprog - 1).Value), 5)
            End If

            numprog = 10
            MyXl.Application.Cells(Rig, numprog).Font.Bold = False
            MyXl.Application.Cells(Rig, numprog).Value = rrcd3.Fields("usciteValuta").Value

            numprog = 11
            MyXl.Application.Cells(Rig, numprog).Font.Bold = False
            MyXl.Application.Cells(Rig, numprog).Value = rrcd3.Fields("usciteeuro").Value

            numprog = 12
            MyXl.Application.Cells(Rig, numprog).Font.Bold = True
            If Not IsNt(MyXl.Application.Cells(Rig, numprog - 1).Value) Then
                MyXl.Application.Cells(Rig, numprog).Value = Math.Round((MyXl.Application.Cells(Rig, numprog - 2).Value) / (MyXl.Application.Cells(Rig, numprog - 1).Value), 5)
            End If


            rrcd3.MoveNext()

        Loop

        numprog = 6
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        If Not rrcd3.EOF AndAlso Not IsNt(rrcd3.Fields("saldoeuro").Value) Then
            MyXl.Application.Cells(Rig, numprog).Value = Math.Round(rrcd3.Fields("saldoValuta").Value / rrcd3.Fields("saldoeuro").Value, 5)
        End If

        Rig = Rig + 1
        numprog = 1

        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = DataFine

        numprog = 2

        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = DesValuta(C_Valuta)
        numprog = 3
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        ' This row adds the "Cassa" and "Banca" rows directly above it, column by column, and
        ' recomputes the three ratio columns. Example: cash 100 and 4 euro plus bank 900 and 36
        ' euro gives 1000 and 40, a rate of 25.
        MyXl.Application.Cells(Rig, numprog).Value = "Esistenza Iniziale"
        numprog = 4
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        ' Rig - 2 is the "Cassa" row and Rig - 1 is the "Banca" row.
        MyXl.Application.Cells(Rig, numprog).Value = MyXl.Application.Cells(Rig - 2, numprog).Value + MyXl.Application.Cells(Rig - 1, numprog).Value
        numprog = 5
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = MyXl.Application.Cells(Rig - 2, numprog).Value + MyXl.Application.Cells(Rig - 1, numprog).Value
        numprog = 6
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        If Not IsNt(MyXl.Application.Cells(Rig, numprog - 1).Value) Then
            MyXl.Application.Cells(Rig, numprog).Value = Math.Round((MyXl.Application.Cells(Rig, numprog - 2).Value) / (MyXl.Application.Cells(Rig, numprog - 1).Value), 5)
        End If
        numprog = 7
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = MyXl.Application.Cells(Rig - 2, numprog).Value + MyXl.Application.Cells(Rig - 1, numprog).Value
        numprog = 8
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = MyXl.Application.Cells(Rig - 2, numprog).Value + MyXl.Application.Cells(Rig - 1, numprog).Value
        numprog = 9
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        If Not IsNt(MyXl.Application.Cells(Rig, numprog - 1).Value) Then
            MyXl.Application.Cells(Rig, numprog).Value = Math.Round((MyXl.Application.Cells(Rig, numprog - 2).Value) / (MyXl.Application.Cells(Rig, numprog - 1).Value), 5)
        End If
        numprog = 10
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = MyXl.Application.Cells(Rig - 2, numprog).Value + MyXl.Application.Cells(Rig - 1, numprog).Value
        numprog = 11
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = MyXl.Application.Cells(Rig - 2, numprog).Value + MyXl.Application.Cells(Rig - 1, numprog).Value
        numprog = 12
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        If Not IsNt(MyXl.Application.Cells(Rig, numprog - 1).Value) Then
            MyXl.Application.Cells(Rig, numprog).Value = Math.Round((MyXl.Application.Cells(Rig, numprog - 2).Value) / (MyXl.Application.Cells(Rig, numprog - 1).Value), 5)
        End If


        ' The recordset is closed here so the Errori handler finds it shut if a later step fails.
        rrcd3.Close()


        If Not IsNt(netTransferred) _
            And Not IsNt(grossbirr) Then

            ' The rate is the combined currency balance over the combined euro balance, rounded to
            ' six places. Example: 1000 / 40 = 25. The purchase from rrcd1 is added only after
            ' this, so it plays no part in the rate.
            TassoCalcolato = Math.Round(grossbirr / netTransferred, 6)


            ' A TmpCambi row is written only when the (possibly clamped) period start is later
            ' than DataDef.
            If DataInizio > DataDef Then

                sql = "select * from TmpCambi"
                ' rrcd20 uses the cn_temp connection. If AddNew or Update fails, Errori cancels
                ' the pending edit before closing it.
                rrcd20.Open(sql, cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                With rrcd20
                    .AddNew()
                    .Fields("IdValuta").Value = C_Valuta
                    .Fields("Inizio").Value = DataInizio
                    .Fields("Fine").Value = DataFine
                    .Fields("idprogetto").Value = Id_Progetto
                    ' The sede is looked up from the project id assigned on the line above, which
                    ' is Id_Progetto.
                    .Fields("idsede").Value = Sede_progetto(.Fields("idprogetto").Value)
                    .Fields("TassoCalcolato").Value = TassoCalcolato
                    .Fields("grossbirr").Value = grossbirr
                    ' The stored amounts are the carried cash-plus-bank balances, without the
                    ' purchase.
                    .Fields("neteuro").Value = netTransferred

                    .Update()
                    .Close()
                End With
            End If


        End If


        Rig = Rig + 1
        numprog = 1

        numprog = 1
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        ' The purchase date and amounts come from the record rrcd1 is currently on. This method
        ' reads rrcd1 but never moves it.
        MyXl.Application.Cells(Rig, numprog).Value = rrcd1.Fields("iddate").Value

        numprog = 2

        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = DesValuta(C_Valuta)
        numprog = 3
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        MyXl.Application.Cells(Rig, numprog).Value = "Acquisto Valuta"
        numprog = 4
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        MyXl.Application.Cells(Rig, numprog).Value = rrcd1.Fields("grossbirr").Value
        numprog = 5
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        ' Columns 10 to 12 of this row are not written. The "Totale Disp.Valuta" row later reads
        ' its columns 10 and 11.
        MyXl.Application.Cells(Rig, numprog).Value = rrcd1.Fields("netTransferred").Value
        If Not IsNt(rrcd1.Fields("grossbirr").Value) Then
            ' The purchase is added to the ByRef totals after TassoCalcolato and the TmpCambi row
            ' are done. The caller therefore gets totals that include the purchase and a rate that
            ' does not.
            grossbirr = grossbirr + rrcd1.Fields("grossbirr").Value
        End If
        If Not IsNt(rrcd1.Fields("netTransferred").Value) Then
            netTransferred = netTransferred + rrcd1.Fields("netTransferred").Value
        End If
        numprog = 6
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        If Not IsNt(MyXl.Application.Cells(Rig, numprog - 1).Value) Then
            MyXl.Application.Cells(Rig, numprog).Value = Math.Round((MyXl.Application.Cells(Rig, numprog - 2).Value) / (MyXl.Application.Cells(Rig, numprog - 1).Value), 5)
        End If

        numprog = 7
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        MyXl.Application.Cells(Rig, numprog).Value = rrcd1.Fields("grossbirr").Value

        numprog = 8
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        MyXl.Application.Cells(Rig, numprog).Value = rrcd1.Fields("netTransferred").Value

        numprog = 9
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        If Not IsNt(MyXl.Application.Cells(Rig, numprog - 1).Value) Then
            MyXl.Application.Cells(Rig, numprog).Value = Math.Round((MyXl.Application.Cells(Rig, numprog - 2).Value) / (MyXl.Application.Cells(Rig, numprog - 1).Value), 5)
        End If

        Rig = Rig + 1
        ' The caller's period start becomes the purchase date through the ByRef argument.
        DataInizio = rrcd1.Fields("iddate").Value
        numprog = 1
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = rrcd1.Fields("iddate").Value

        numprog = 2

        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = DesValuta(C_Valuta)
        numprog = 3
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        MyXl.Application.Cells(Rig, numprog).Value = "Totale Disp.Valuta"
        numprog = 4
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        ' Rig - 2 is now the "Esistenza Iniziale" row and Rig - 1 the "Acquisto Valuta" row. The
        ' TmpCambi insert writes nothing to the sheet, so no row lies between them.
        MyXl.Application.Cells(Rig, numprog).Value = MyXl.Application.Cells(Rig - 2, numprog).Value + MyXl.Application.Cells(Rig - 1, numprog).Value
        numprog = 5
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = MyXl.Application.Cells(Rig - 2, numprog).Value + MyXl.Application.Cells(Rig - 1, numprog).Value
        numprog = 6
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        If Not IsNt(MyXl.Application.Cells(Rig, numprog - 1).Value) Then
            MyXl.Application.Cells(Rig, numprog).Value = Math.Round((MyXl.Application.Cells(Rig, numprog - 2).Value) / (MyXl.Application.Cells(Rig, numprog - 1).Value), 5)
        End If
        numprog = 7
        MyXl.Application.Cells(Rig, numprog).Font.Bold = False
        ' Columns 7 and 8 are written three times on this row. The last write, inflows minus
        ' outflows, is what remains.
        MyXl.Application.Cells(Rig, numprog).Value = 0
        numprog = 8
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = 0
        numprog = 7
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = MyXl.Application.Cells(Rig - 2, numprog).Value + MyXl.Application.Cells(Rig - 1, numprog).Value
        numprog = 8
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = MyXl.Application.Cells(Rig - 2, numprog).Value + MyXl.Application.Cells(Rig - 1, numprog).Value
        numprog = 9
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        If Not IsNt(MyXl.Application.Cells(Rig, numprog - 1).Value) Then
            MyXl.Application.Cells(Rig, numprog).Value = Math.Round((MyXl.Application.Cells(Rig, numprog - 2).Value) / (MyXl.Application.Cells(Rig, numprog - 1).Value), 5)
        End If

        numprog = 7
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        ' numprog + 3 points at the matching outflow column: 10 for column 7 and 11 for column 8.
        ' The result is inflows of both rows minus their outflows. Example: opening inflows 1200
        ' and outflows 200 plus purchase inflows 500 give 1500.
        MyXl.Application.Cells(Rig, numprog).Value = MyXl.Application.Cells(Rig - 2, numprog).Value + MyXl.Application.Cells(Rig - 1, numprog).Value - MyXl.Application.Cells(Rig - 2, numprog + 3).Value - MyXl.Application.Cells(Rig - 1, numprog + 3).Value
        numprog = 8
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        MyXl.Application.Cells(Rig, numprog).Value = MyXl.Application.Cells(Rig - 2, numprog).Value + MyXl.Application.Cells(Rig - 1, numprog).Value - MyXl.Application.Cells(Rig - 2, numprog + 3).Value - MyXl.Application.Cells(Rig - 1, numprog + 3).Value
        numprog = 9
        MyXl.Application.Cells(Rig, numprog).Font.Bold = True
        ' Column 9 is recomputed from the net values, replacing the ratio written a few lines
        ' above.
        If Not IsNt(MyXl.Application.Cells(Rig, numprog - 1).Value) Then
            MyXl.Application.Cells(Rig, numprog).Value = Math.Round((MyXl.Application.Cells(Rig, numprog - 2).Value) / (MyXl.Application.Cells(Rig, numprog - 1).Value), 5)
        End If

Fine:
        ' Exit Sub keeps the normal path from running into the Errori handler below.
        Exit Sub

' The open recordsets are closed and the error is passed on to the caller.
Errori:
        ' State is a bit mask, so the open flag is tested with And rather than equality.
        If (rrcd3.State And ObjectStateEnum.adStateOpen) <> 0 Then rrcd3.Close()
        If (rrcd20.State And ObjectStateEnum.adStateOpen) <> 0 Then
            ' A record still being added or edited is cancelled before Close.
            If rrcd20.EditMode <> EditModeEnum.adEditNone Then rrcd20.CancelUpdate()
            rrcd20.Close()
        End If
        ' Raising again with the same number, source and description lets the caller see the
        ' original error.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub

    ''' <summary>
    ''' The direct rate (CambiDiretti) of the project Id_Progetto for the currency that was in force
    ''' before Data: the rate of the latest period starting before it; 1 when there is none, as
    ''' TassoMedioP answers for the Cambi table.
    ''' </summary>
    Private Function TassoPrecedente(ByVal C_Valuta As Double, ByVal Data As Date) As Double
        ' Apri_Cs is called before cs is used for the command. cs is closed again right after the
        ' single read, while Using disposes only the command.
        Apri_Cs()
        Using Comando As SqlClient.SqlCommand = cs.CreateCommand
            ' TOP 1 with ORDER BY Inizio DESC picks the latest period. The strict < leaves out a
            ' period that starts exactly on Data.
            Comando.CommandText = "SELECT TOP 1 Tasso FROM CambiDiretti WHERE IdProgetto = @IdProgetto AND IdValuta = @IdValuta AND Inizio < @Data ORDER BY Inizio DESC"
            Comando.Parameters.AddWithValue("@IdProgetto", Id_Progetto)
            Comando.Parameters.AddWithValue("@IdValuta", C_Valuta)
            Comando.Parameters.AddWithValue("@Data", Data)
            Dim Tasso As Object = Comando.ExecuteScalar()
            cs.Close()
            If IsNt(Tasso) Then Return 1
            ' CDbl converts whatever numeric type the Tasso column returns to the function's
            ' Double.
            Return CDbl(Tasso)
        End Using
    End Function

End Module
