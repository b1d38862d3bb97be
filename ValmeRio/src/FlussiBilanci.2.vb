' Builds a cash-flow statement for one date range into a scratch table named Flussi plus the
' workstation name, which is dropped and recreated on every run. The table is filled in sections,
' each tagged with a Dove code: 10 starting cash, 20 cash revenues, 30 funds available, 40 cash
' expenditures, 50 receivables, 60 payables, 70 final cash, 80 and 90 non-cash revenues and
' expenditures, and 100 an expenditure summary by sub-account. Sections 10 to 90 share one
' pattern: a summary query is opened into rrcd1, a header row with totals is appended to rrcd0 for
' each group, and a detail query opened into rrcd2 adds breakdown rows for that group. Section 100
' is a single INSERT ... SELECT run on the server. The parameters are first copied into
' module-level variables, because the query builders take no arguments, and errors are routed to
' one handler that reports and then continues.
Imports ADODB
Partial Module FlussiBilanci
    ''' <summary>
    ''' XDataInizio and XDataFine bound the period. xCurr selects which pair of amount columns the
    ''' section 100 summary adds up. XBitSede and XBitProject decide whether rows keep their own
    ''' site and project ids. X_sede, X_Coord, X_Progetto and X_Donor are filters that later SQL
    ''' tests with IsNt before applying them.
    ''' </summary>
    Public Sub CreaFlussiBilancio(XDataInizio As Date, XDataFine As Date, xCurr As Boolean, XField As Boolean, XBitSede As Boolean, XBitProject As Boolean, X_sede As Double, X_Coord As Double, X_Progetto As Double, X_Donor As String)
        'Flussi di Bilancio
        'By Cash
        '20 Proventi x Prodotto Del Gruppo
        '40 Costi x Prodotto
        'Approvati Non Ancora ricevuti 
        '10 Liquidità Iniziale
        '30 Liquidità Per prodotto
        '60 Debiti 
        '50 Crediti
        'Cash Safe
        '70 Liquidità Finale
        'Non Cash
        '80 Proventi x Prodotto Del Gruppo
        '90 Costi x Prodotto
        '100 Proventi e Costi Non Cash
        Dim c As Integer
        Dim Rif As Boolean
        Dim s0 As String
        Dim s1 As Date
        Dim Art45 As Boolean
        Dim Integrati As Boolean
        Dim Rit001v01 As Boolean
        Const MySGruppo As String = "Flusso Periodico"
        Const MySBudgetitem As String = "Flusso Periodico"
        Const MySDettagli As String = "Flusso Periodico"
        Dim i As Integer
        Dim ce As Boolean
        Dim If1 As String
        Dim If2 As Date
        Dim n_Grupppi As String
        Dim w_rigapiva As String
        Dim wQuery As String
        Dim NomeTabella As String
        Dim wIf1 As String
        Dim wIf2 As Date
        Dim TabellaPar As ADODB.Recordset
        Dim rr12 As ADODB.Recordset
        Dim rr13 As ADODB.Recordset
        Dim rr14 As ADODB.Recordset
        Dim rr15 As ADODB.Recordset
        Dim i_gruppoTr As String
        Dim idbTr As Integer
        Dim wDove As Integer
        Dim PrimoGiro As Boolean
        Dim TabellaDett As ADODB.Recordset
        Dim CSGruppo As String
        Dim CSBudgetitem As String
        Dim CSDettagli As String
        Dim TestaFlussi As Integer
        Dim wqueryx As String
        Dim wCriteri As String
        Dim SpeseSiTest As Boolean
        Dim IsUnione As Boolean
        Dim NomeTabellaSoci As String
        Dim idSoci As Integer
        'Inizio Parametri
        ce = True
        ' These module-level copies must be set before any query string is built: DataInizio and
        ' DataFine feed StringaData in the summary insert, and the BitSede, BitProject and C_
        ' values steer both the field copying below and the filter clauses.
        DataInizio = XDataInizio
        DataFine = XDataFine
        BCurr = xCurr
        BField = XField
        BitSede = XBitSede
        BitProject = XBitProject
        'Inizio Parametri

        C_sede = X_sede
        C_Coord = X_Coord
        C_Progetto = X_Progetto
        C_Donor = X_Donor

        ' The first run on a workstation has no table to drop, so errors are ignored only for the
        ' DROP. The normal handler is restored before the CREATE, so a failing CREATE is reported.
        On Error Resume Next
        ' Suffixing the table name with ApriDbSede.NomePc gives each machine its own scratch
        ' table, so two users running the report do not overwrite each other's rows.
        sql = " DROP Table Flussi" & ApriDbSede.NomePc
        cn.Execute(sql)
        On Error GoTo Errore
        ' Dove orders the sections. Incassi, Pagamenti and Saldo carry group totals, and the CP
        ' columns carry breakdown lines. Every numeric column defaults to 0, so a column a section
        ' never sets, such as idsedecompetenza when BitSede is False, reads as 0 and not null.
        sql = " Create Table Flussi" & ApriDbSede.NomePc & "  ("
        sql = sql & vbCrLf & " Id int not NULL identity(1, 1)  "
        sql = sql & vbCrLf & " , Dove Int Not Null Default 0"
        sql = sql & vbCrLf & " , Gruppo NVarChar(40) Null"
        sql = sql & vbCrLf & " , Cosa NVarChar(40) Null"
        sql = sql & vbCrLf & " , IdGruppi NVarChar(15) Null"
        sql = sql & vbCrLf & " , IdGruppo Int Not Null Default 0"
        sql = sql & vbCrLf & " , Incassi Decimal (18, 2) Not Null Default 0"
        sql = sql & vbCrLf & " , Pagamenti Decimal (18, 2) Not Null Default 0"
        sql = sql & vbCrLf & " , Saldo Decimal (18, 2) Not Null Default 0"
        sql = sql & vbCrLf & " , idsedecompetenza Int Not Null Default 0"
        sql = sql & vbCrLf & " , idsedeamm Int Not Null Default 0"
        sql = sql & vbCrLf & " , idprogettorendiconto Int Not Null Default 0"
        sql = sql & vbCrLf & " , IdGruppoCP Int Not Null Default 0"
        sql = sql & vbCrLf & " , BudgetItemCP NVarChar(100) Null"
        sql = sql & vbCrLf & " , dettagliCP NVarChar(100) Null"
        sql = sql & vbCrLf & " , IncassiCP Decimal (18, 2) Not Null Default 0"
        sql = sql & vbCrLf & " , PagamentiCP Decimal (18, 2) Not Null Default 0"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        ' rrcd0 is opened once on the whole new table with a keyset, pessimistic cursor, and every
        ' row-by-row section below appends to it with AddNew and Update.
        rrcd0.Open("Flussi" & ApriDbSede.NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error GoTo Errore
        ' Section 10 writes one row per record of the starting-balance query, with no detail
        ' breakdown.
        rrcd1.Open(StringaQueryCashIni(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd1.EOF()
            rrcd0.AddNew()
            rrcd0("Dove").Value = 10
            rrcd0("Gruppo").Value = "Liquidity"
            rrcd0("Cosa").Value = "Starting Cash Balances"
            rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
            rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
            rrcd0("Incassi").Value = rrcd1("Incassi").Value
            rrcd0("Pagamenti").Value = rrcd1("Pagamenti").Value
            ' Saldo is always receipts minus payments for the row. For example, Incassi 1500.00
            ' and Pagamenti 400.00 give Saldo 1100.00, and a group with only payments gets a
            ' negative balance.
            rrcd0("Saldo").Value = rrcd1("Incassi").Value - rrcd1("Pagamenti").Value

            ' Starting balances take the filter site C_sede for both site columns rather than a
            ' value from the query. The project is written as 0, which is the same as leaving the
            ' default.
            If BitSede Then
                rrcd0("idsedecompetenza").Value = C_sede
                rrcd0("idsedeamm").Value = C_sede
            End If
            If BitProject Then
                rrcd0("idprogettorendiconto").Value = 0
            End If
            rrcd0.Update()
            '

            rrcd1.MoveNext()

        End While
        rrcd1.Close()
        '
        Stringa = "Revenues By Cash"
        'With PROVENTI BY CASH  

        rrcd1.Open(StringaQueryProv(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd1.EOF()

            ' The detail recordset is opened again for every summary row and closed at the end of
            ' that iteration. ADO will not open a Recordset object that is still open, so the
            ' Close below must stay inside the loop.
            rrcd2.Open(StringaProventiQueryCPC(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd0.AddNew()
            rrcd0("Dove").Value = 20
            rrcd0("Gruppo").Value = "Revenues"
            rrcd0("Cosa").Value = Stringa
            rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
            rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
            rrcd0("Incassi").Value = rrcd1("Incassi").Value
            rrcd0("Pagamenti").Value = rrcd1("Pagamenti").Value
            rrcd0("Saldo").Value = rrcd1("Incassi").Value - rrcd1("Pagamenti").Value

            If BitSede Then
                rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
            End If
            If BitProject Then
                rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
            End If
            rrcd0.Update()

            ' Detail rows set Incassi, Pagamenti and Saldo to 0 and leave Gruppo null. Summing the
            ' main columns over a section therefore counts only header rows, while the breakdown
            ' amounts sit in IncassiCP and PagamentiCP. IdGruppoCP repeats the header's IdGruppo
            ' so that each detail row can be matched to its header.
            While Not rrcd2.EOF()

                rrcd0.AddNew()
                rrcd0("Dove").Value = 20
                rrcd0("Cosa").Value = Stringa
                rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
                rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
                rrcd0("Incassi").Value = 0
                rrcd0("Pagamenti").Value = 0
                rrcd0("Saldo").Value = 0
                If BitSede Then
                    rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                    rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
                End If
                If BitProject Then
                    rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
                End If

                rrcd0("IdGruppoCP").Value = rrcd1("IdGruppo").Value
                rrcd0("BudgetItemCP").Value = rrcd2("BudgetItem").Value
                rrcd0("dettagliCP").Value = rrcd2("dettagli").Value
                rrcd0("IncassiCP").Value = rrcd2("Incassi").Value
                rrcd0("PagamentiCP").Value = rrcd2("Pagamenti").Value

                ' Advancing rrcd2 before rrcd0.Update is harmless, because the detail values have
                ' already been copied into rrcd0's pending row.
                rrcd2.MoveNext()
                rrcd0.Update()

            End While

            rrcd2.Close()
            rrcd1.MoveNext()

        End While
        rrcd1.Close()

        'intanto partiamo con proventi e costi , anche sui trasferimenti interni

        Stringa = "Funds available"
        'With PROVENTI TRASFERIMENTI 

        rrcd1.Open(StringaQueryTrasf(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd1.EOF()

            rrcd2.Open(StringaProventiQueryCPC(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd0.AddNew()
            rrcd0("Dove").Value = 30
            rrcd0("Gruppo").Value = "Liquidity"
            rrcd0("Cosa").Value = Stringa
            rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
            rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
            rrcd0("Incassi").Value = rrcd1("Incassi").Value
            rrcd0("Pagamenti").Value = rrcd1("Pagamenti").Value
            rrcd0("Saldo").Value = rrcd1("Incassi").Value - rrcd1("Pagamenti").Value
            If BitSede Then
                rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
            End If
            If BitProject Then
                rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
            End If
            rrcd0.Update()

            While Not rrcd2.EOF()
                On Error GoTo Errore
                rrcd0.AddNew()
                rrcd0("Dove").Value = 30
                rrcd0("Cosa").Value = Stringa
                rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
                rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
                rrcd0("Incassi").Value = 0
                rrcd0("Pagamenti").Value = 0
                rrcd0("Saldo").Value = 0
                If BitSede Then
                    rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                    rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
                End If
                If BitProject Then
                    rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
                End If

                rrcd0("IdGruppoCP").Value = rrcd1("IdGruppo").Value
                rrcd0("BudgetItemCP").Value = rrcd2("BudgetItem").Value
                rrcd0("dettagliCP").Value = rrcd2("dettagli").Value
                rrcd0("IncassiCP").Value = rrcd2("Incassi").Value
                rrcd0("PagamentiCP").Value = rrcd2("Pagamenti").Value


                rrcd2.MoveNext()
                rrcd0.Update()

            End While

            rrcd2.Close()
            rrcd1.MoveNext()

        End While
        rrcd1.Close()
        '
        Stringa = "Expenditures paid by Cash"

        ' Section 40 takes its headers from StringaQueryOneri and its breakdown from
        ' StringaQueryDettOneriCash. It is otherwise identical to section 20, with the
        ' Expenditures label.
        rrcd1.Open(StringaQueryOneri(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd1.EOF()

            rrcd2.Open(StringaQueryDettOneriCash(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd0.AddNew()
            rrcd0("Dove").Value = 40
            rrcd0("Gruppo").Value = "Expenditures"
            rrcd0("Cosa").Value = Stringa
            rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
            rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
            rrcd0("Incassi").Value = rrcd1("Incassi").Value
            rrcd0("Pagamenti").Value = rrcd1("Pagamenti").Value
            rrcd0("Saldo").Value = rrcd1("Incassi").Value - rrcd1("Pagamenti").Value
            If BitSede Then
                rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
            End If
            If BitProject Then
                rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
            End If
            rrcd0.Update()

            While Not rrcd2.EOF()

                rrcd0.AddNew()
                rrcd0("Dove").Value = 40
                rrcd0("Cosa").Value = Stringa
                rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
                rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
                rrcd0("Incassi").Value = 0
                rrcd0("Pagamenti").Value = 0
                rrcd0("Saldo").Value = 0
                If BitSede Then
                    rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                    rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
                End If
                If BitProject Then
                    rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
                End If

                rrcd0("IdGruppoCP").Value = rrcd1("IdGruppo").Value
                rrcd0("BudgetItemCP").Value = rrcd2("BudgetItem").Value
                rrcd0("dettagliCP").Value = rrcd2("dettagli").Value
                rrcd0("IncassiCP").Value = rrcd2("Incassi").Value
                rrcd0("PagamentiCP").Value = rrcd2("Pagamenti").Value


                rrcd2.MoveNext()
                rrcd0.Update()

            End While

            rrcd2.Close()
            rrcd1.MoveNext()

        End While
        rrcd1.Close()


        'RICEVUTI
        Stringa = "Receivebles changed by Cash"
        'With Crediti

        rrcd1.Open(StringaQueryCreditiCash(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd1.EOF()

            rrcd2.Open(StringaQueryDettVarCreditiCash(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd0.AddNew()
            rrcd0("Dove").Value = 50
            rrcd0("Cosa").Value = Stringa
            rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
            rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
            rrcd0("Incassi").Value = rrcd1("Incassi").Value
            rrcd0("Pagamenti").Value = rrcd1("Pagamenti").Value
            rrcd0("Saldo").Value = rrcd1("Incassi").Value - rrcd1("Pagamenti").Value
            rrcd0("Gruppo").Value = "Receivebles"
            If BitSede Then
                rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
            End If
            If BitProject Then
                rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
            End If


            rrcd0.Update()

            While Not rrcd2.EOF()

                rrcd0.AddNew()
                rrcd0("Dove").Value = 50
                rrcd0("Cosa").Value = Stringa
                rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
                rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
                rrcd0("Incassi").Value = 0
                rrcd0("Pagamenti").Value = 0
                rrcd0("Saldo").Value = 0
                If BitSede Then
                    rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                    rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
                End If
                If BitProject Then
                    rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
                End If

                rrcd0("IdGruppoCP").Value = rrcd1("IdGruppo").Value
                rrcd0("BudgetItemCP").Value = rrcd2("BudgetItem").Value
                rrcd0("dettagliCP").Value = rrcd2("dettagli").Value
                rrcd0("IncassiCP").Value = rrcd2("Incassi").Value
                rrcd0("PagamentiCP").Value = rrcd2("Pagamenti").Value

                rrcd2.MoveNext()
                rrcd0.Update()

            End While

            rrcd2.Close()
            rrcd1.MoveNext()

        End While
        rrcd1.Close()

        'DEBITI
        Stringa = "Payables changed by Cash"
        'With DEBITI

        rrcd1.Open(StringaQueryDebitiCash(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd1.EOF()

            rrcd2.Open(StringaQueryDettVarDebitiCash(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd0.AddNew()
            rrcd0("Dove").Value = 60
            rrcd0("Gruppo").Value = "Payables"
            rrcd0("Cosa").Value = Stringa
            rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
            rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
            rrcd0("Incassi").Value = rrcd1("Incassi").Value
            rrcd0("Pagamenti").Value = rrcd1("Pagamenti").Value
            rrcd0("Saldo").Value = rrcd1("Incassi").Value - rrcd1("Pagamenti").Value
            If BitSede Then
                rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
            End If
            If BitProject Then
                rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
            End If

            rrcd0.Update()

            While Not rrcd2.EOF()
                rrcd0.AddNew()
                rrcd0("Dove").Value = 60
                rrcd0("Cosa").Value = Stringa
                rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
                rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
                rrcd0("Incassi").Value = 0
                rrcd0("Pagamenti").Value = 0
                rrcd0("Saldo").Value = 0
                If BitSede Then
                    rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                    rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
                End If
                If BitProject Then
                    rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
                End If

                rrcd0("IdGruppoCP").Value = rrcd1("IdGruppo").Value
                rrcd0("BudgetItemCP").Value = rrcd2("BudgetItem").Value
                rrcd0("dettagliCP").Value = rrcd2("dettagli").Value
                rrcd0("IncassiCP").Value = rrcd2("Incassi").Value
                rrcd0("PagamentiCP").Value = rrcd2("Pagamenti").Value

                rrcd2.MoveNext()
                rrcd0.Update()

            End While

            rrcd2.Close()
            rrcd1.MoveNext()

        End While
        rrcd1.Close()

        Stringa = "Liquidity Final Balance"
        Stringa = "Liquidity Final Balance From bookkeeping"

        ' Section 70 mirrors section 10: it writes headers only, with no detail query, both site
        ' columns take C_sede, and the project is written as 0. It differs only in the query and
        ' labels, and the Cosa text is the later of the two values just assigned.
        rrcd1.Open(StringaQuerySaldoLiqFinale(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd1.EOF()

            rrcd0.AddNew()
            rrcd0("Dove").Value = 70
            rrcd0("Gruppo").Value = "Final Liquidity"
            rrcd0("Cosa").Value = Stringa
            rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
            rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
            rrcd0("Incassi").Value = rrcd1("Incassi").Value
            rrcd0("Pagamenti").Value = rrcd1("Pagamenti").Value
            rrcd0("Saldo").Value = rrcd1("Incassi").Value - rrcd1("Pagamenti").Value

            If BitSede Then
                rrcd0("idsedecompetenza").Value = C_sede
                rrcd0("idsedeamm").Value = C_sede
            End If
            If BitProject Then
                rrcd0("idprogettorendiconto").Value = 0
            End If
            rrcd0.Update()

            rrcd1.MoveNext()

        End While
        rrcd1.Close()

        'NON Cash
        Stringa = "Incomes  non Cash"
        'With PROVENTI NON CASH 
        On Error GoTo Errore
        ' Section 80 and section 90 both draw their breakdown from StringaQueryCPNC. They differ
        ' only in the header query, the Dove code and the Gruppo label.
        rrcd1.Open(StringaQueryProvNC(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd1.EOF()

            rrcd2.Open(StringaQueryCPNC(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd0.AddNew()
            rrcd0("Dove").Value = 80
            rrcd0("Gruppo").Value = "Revenues"
            rrcd0("Cosa").Value = Stringa
            rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
            rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
            rrcd0("Incassi").Value = rrcd1("Incassi").Value
            rrcd0("Pagamenti").Value = rrcd1("Pagamenti").Value
            rrcd0("Saldo").Value = rrcd1("Incassi").Value - rrcd1("Pagamenti").Value
            If BitSede Then
                rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
            End If
            If BitProject Then
                rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
            End If
            rrcd0.Update()

            While Not rrcd2.EOF()

                rrcd0.AddNew()
                rrcd0("Dove").Value = 80
                rrcd0("Cosa").Value = Stringa
                rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
                rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
                rrcd0("Incassi").Value = 0
                rrcd0("Pagamenti").Value = 0
                rrcd0("Saldo").Value = 0
                If BitSede Then
                    rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                    rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
                End If
                If BitProject Then
                    rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
                End If

                rrcd0("IdGruppoCP").Value = rrcd1("IdGruppo").Value
                rrcd0("BudgetItemCP").Value = rrcd2("BudgetItem").Value
                rrcd0("dettagliCP").Value = rrcd2("dettagli").Value
                rrcd0("IncassiCP").Value = rrcd2("Incassi").Value
                rrcd0("PagamentiCP").Value = rrcd2("Pagamenti").Value


                rrcd2.MoveNext()
                rrcd0.Update()

            End While

            rrcd2.Close()
            rrcd1.MoveNext()

        End While
        rrcd1.Close()

        'costi nn cash


        Stringa = "Expeditures non Cash"

        ' Section 90 writes non-cash expenditure headers with Dove 90 and reuses the non-cash
        ' detail query.
        rrcd1.Open(StringaQueryOneriNC(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd1.EOF()

            rrcd2.Open(StringaQueryCPNC(), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd0.AddNew()
            rrcd0("Dove").Value = 90
            rrcd0("Gruppo").Value = "Expenditures"
            rrcd0("Cosa").Value = Stringa
            rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
            rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
            rrcd0("Incassi").Value = rrcd1("Incassi").Value
            rrcd0("Pagamenti").Value = rrcd1("Pagamenti").Value
            rrcd0("Saldo").Value = rrcd1("Incassi").Value - rrcd1("Pagamenti").Value
            If BitSede Then
                rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
            End If
            If BitProject Then
                rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
            End If
            rrcd0.Update()

            While Not rrcd2.EOF()

                rrcd0.AddNew()
                rrcd0("Dove").Value = 90
                rrcd0("Cosa").Value = Stringa
                rrcd0("IdGruppi").Value = rrcd1("IdGruppi").Value
                rrcd0("IdGruppo").Value = rrcd1("IdGruppo").Value
                rrcd0("Incassi").Value = 0
                rrcd0("Pagamenti").Value = 0
                rrcd0("Saldo").Value = 0
                If BitSede Then
                    rrcd0("idsedecompetenza").Value = rrcd1("idsedecompetenza").Value
                    rrcd0("idsedeamm").Value = rrcd1("idsedeamm").Value
                End If
                If BitProject Then
                    rrcd0("idprogettorendiconto").Value = rrcd1("idprogettorendiconto").Value
                End If

                rrcd0("IdGruppoCP").Value = rrcd1("IdGruppo").Value
                rrcd0("BudgetItemCP").Value = rrcd2("BudgetItem").Value
                rrcd0("dettagliCP").Value = rrcd2("dettagli").Value
                rrcd0("IncassiCP").Value = rrcd2("Incassi").Value
                rrcd0("PagamentiCP").Value = rrcd2("Pagamenti").Value


                rrcd2.MoveNext()
                rrcd0.Update()

            End While

            rrcd2.Close()
            rrcd1.MoveNext()

        End While
        rrcd1.Close()

        ' Section 100 builds the rows on the server with a single INSERT ... SELECT that groups
        ' the ledger NomeContabilità by sub-account, rather than looping through recordsets.
        sql = " INSERT INTO Flussi" & ApriDbSede.NomePc & "  ("
        sql = sql & vbCrLf & " Dove"
        sql = sql & vbCrLf & " , Gruppo"
        sql = sql & vbCrLf & " , Cosa"
        sql = sql & vbCrLf & " , IdGruppi"
        sql = sql & vbCrLf & " , IdGruppo "
        sql = sql & vbCrLf & " , Incassi"
        sql = sql & vbCrLf & " , Pagamenti"
        sql = sql & vbCrLf & " , Saldo"
        sql = sql & vbCrLf & " , idsedecompetenza"
        sql = sql & vbCrLf & " , idsedeamm "
        ' The project column is added here only under BitProject, and the SELECT adds
        ' P.idprogettorendiconto under the same condition, so column and value counts stay equal:
        ' 16 with the project and 15 without. If either condition is changed on its own, the
        ' INSERT fails.
        If BitProject Then
            sql = sql & vbCrLf & " , idprogettorendiconto"
        End If
        sql = sql & vbCrLf & " , IdGruppoCP"
        sql = sql & vbCrLf & " , BudgetItemCP"
        sql = sql & vbCrLf & " , dettagliCP"
        sql = sql & vbCrLf & " , IncassiCP "
        sql = sql & vbCrLf & " , PagamentiCP "
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & "SELECT "
        ' Every summary row gets Dove 100 and two fixed labels. IdGruppi and IDGruppo come from
        ' the group table.
        sql = sql & vbCrLf & " 100"
        sql = sql & vbCrLf & " , 'Expenditures - Resume'"
        sql = sql & vbCrLf & " , 'Expenditures By Sub-Account'"
        sql = sql & vbCrLf & " , G.IdGruppi "
        sql = sql & vbCrLf & ",  G.IDGruppo "

        ' When BCurr is True, the totals use DareBLoco and AvereBLoco; otherwise they use
        ' Eurodepositi and Europrelievi. Saldo is the sum of debit minus credit, so debits of 300
        ' and credits of 120 in one group give 180.
        If BCurr Then
            sql = sql & vbCrLf & ", SUM( P.DareBLoco) AS Incassi "
            sql = sql & vbCrLf & ", SUM( P.AvereBLoco) AS Pagamenti "
            sql = sql & vbCrLf & ", SUM( P.DareBLoco-P.AvereBLoco) AS Saldo "
        Else
            sql = sql & vbCrLf & ", SUM( P.Eurodepositi) AS Incassi "
            sql = sql & vbCrLf & ", SUM( P.Europrelievi) AS Pagamenti "
            sql = sql & vbCrLf & ", SUM( P.Eurodepositi-P.Europrelievi) AS Saldo "
        End If

        ' Case ce matches when BitSede is True, because ce holds True. In that case each row keeps
        ' its own site ids; otherwise C_sede is written as a literal into both site columns.
        Select Case BitSede
            Case ce
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
            Case Else
                sql = sql & vbCrLf & " , " & C_sede
                sql = sql & vbCrLf & " , " & C_sede
        End Select

        Select Case BitProject
            Case ce
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End Select

        ' The five zeros fill the CP columns, because summary rows carry no breakdown.
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0 "
        sql = sql & vbCrLf & " , 0 "

        sql = sql & vbCrLf & " FROM "
        ' Both joins are inner joins, so a group with no matching GruppiCogeRiclCee entry, or with
        ' no ledger rows in the period, produces no output row. Only groups whose idmacro is 4 are
        ' kept.
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"

        ' AreeGeografiche is joined whenever IsNt(C_Coord) is false, which covers every case where
        ' the WHERE clause refers to it. Being an inner join, it also drops ledger rows whose
        ' IdSedeAmm has no AreeGeografiche entry, even when a site filter is the one in use.
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        sql = sql & vbCrLf & " WHERE     "
        ' BETWEEN includes both endpoints, so transactions dated on DataInizio and on DataFine are
        ' both counted.
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "           and (G.idmacro = 4)"

        ' A site filter takes priority over a coordinator filter. With Escluso, it keeps rows
        ' whose competence site is C_sede and whose administering site is not 1, plus rows
        ' administered by C_sede. Without Escluso, for C_sede 12, the text becomes AND
        ' (P.IdSedeCompetenza = 12 OR P.idsedeamm= 12 ).
        If Not IsNt(C_sede) Then
            If Not IsNt(C_sede) And Escluso Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & (C_sede) & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & (C_sede) & ")"
                sql = sql & vbCrLf & "   )"
            Else
                If Not IsNt(C_sede) Then
                    sql = sql & vbCrLf & " AND"
                    sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
                End If
            End If
        Else
            ' With no site filter, a coordinator value matches a row by its competence site, its
            ' administering site, or the main site of its geographic area.
            If Not IsNt(C_Coord) Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & (C_Coord)
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & (C_Coord)
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & (C_Coord)
                sql = sql & vbCrLf & "   )"
            End If
        End If

        ' Escluso is module-level and not set here. When it is True, it also limits the summary to
        ' ledger rows with loco = 1, on top of its effect on the site filter.
        If Escluso Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If

        ' The project filter tests P.idprogetto, whereas the area and donor filters below test
        ' P.idprogettorendiconto.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogetto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If

        ' Id_Area also comes from module state. Its subquery keeps only rows whose reporting
        ' project is listed for that area in AreaBilProgetti.
        If Not IsNt(Id_Area) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        ' The donor is compared with LIKE, so wildcard characters in X_Donor take effect. Single
        ' quotes are doubled so the value stays one string literal: Don't becomes 'Don''t'.
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If

        ' The grouping includes GC.Ordine, GC.Conto, G.BudgetItem and G.Dettagli, which are not
        ' selected. Any site or project column that is selected must also be grouped, so these
        ' cases use the same BitSede and BitProject tests as the SELECT. The literal C_sede needs
        ' no grouping.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine"
        sql = sql & vbCrLf & ", GC.IDMacro "
        sql = sql & vbCrLf & ", G.IdGruppi "
        sql = sql & vbCrLf & ", GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case ce
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case ce
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End Select
        ' The ORDER BY mirrors the grouping keys but leaves out G.IDGruppo.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine"
        sql = sql & vbCrLf & ", GC.IDMacro "
        sql = sql & vbCrLf & ", G.IdGruppi "
        sql = sql & vbCrLf & ", GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case ce
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case ce
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End Select
        On Error GoTo Errore
        ' Exit Sub keeps a successful run from falling through into the error handler below.
        cn.Execute(sql)
        Exit Sub
' Every error after the DROP lands here. The handler shows the message, saves the text in sql
' through SalvaInTxtComando, and Resume Next continues with the statement after the failing one,
' so later sections are still written. During the recordset sections, sql still holds the CREATE
' TABLE text, so that is the text saved for errors raised there.
Errore:
        MsgBox(Err.Description)
        ModuliUniversali.SalvaInTxtComando(sql)
        Resume Next
    End Sub


End Module
