' Builds a month-by-month cash-flow schedule in the ScadenzeMensili table and fills the receipt
' tables it can read. Calcola_crediti and Calcola_Budget_Incassi turn ClientiIncassi and
' BudgetVenditeIncassi rows into per-date totals in ScadenzeIncassi or PortafoglioCrediti,
' choosing the target by the IdTipoRimessa of the row's payment condition. F24_Calcola recomputes
' the net amount of each unpaid F24Pagamenti row. Calcola_scadenze_mese then walks every table
' named in ElencoFilesScadenze, adds each row's outstanding amount into the ScadenzeMensili row
' for its month and year, and carries a running balance through the months starting from the bank
' totals. The procedures share the connection cn, the recordsets rrcd0 to rrcd3 and variables such
' as TblInput and DataDef, and the first three read their cutoff DataDef from the first
' contatorePd row.
Imports ADODB

Module CalcolaScadenziario


    ''' <summary>
    ''' Rebuilds ScadenzeMensili from scratch in five steps: it clears every fatto flag, empties the
    ''' table, adds each listed source table into one row per month and year, deletes the months
    ''' before a fixed cutoff, and fills DispIniziale and DispFinale as a running balance. Each step
    ''' depends on the one before it, so their order must be kept.
    ''' </summary>
    Sub Calcola_scadenze_mese()

        Dim rscfm As New ADODB.Recordset

        ' Month and year of the current source row, used as the key of the ScadenzeMensili row. A
        ' descrizione that matches no Case leaves both at the values of the previous row.
        Dim mm As Double
        Dim AA As Double
        'porta tutto a false x calcolare
        TblInput = "ElencoFilesScadenze"
        ' Passing a table name with a keyset cursor and pessimistic locking opens the whole table
        ' for editing, so each field write goes back to the database with Update.
        rscfm.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' No error handler is set yet, so a failure here, or an empty contatorePd at the MoveFirst
        ' below, is raised to the caller.
        Do While rscfm.EOF = False
            ' Clearing every flag first means the later loop, which skips rows whose fatto is set,
            ' processes every listed table. A flag set earlier, for example by Calcola_crediti,
            ' does not carry into this run.
            rscfm.Fields("fatto").Value = False
            rscfm.Update()
            rscfm.MoveNext()
        Loop

        rscfm.Close()
        rscfm = Nothing

        Close_rrcd()

        ' ***************************************** RICALCOLA TUTTO *****************
        ' svuota la tab di pd
        sql = "delete from scadenzemensili"
        ' Emptying the table is what makes the result a recomputation. The loop below only adds to
        ' month rows it finds, so rows left from a previous run would double every total.
        EseguiSqlComm(sql)
        TblInput = "contatorePd"
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        ' DataDef is the cutoff below which the four date-filtered cases in the loop drop source
        ' rows.
        DataDef = rrcd0.Fields("iddate").Value
        rrcd0.Close()

        rscfm = New ADODB.Recordset
        rscfm.Open("ElencoFilesScadenze", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' An error while walking the listing jumps straight to the bank totals. This handler holds
        ' only until the first On Error Resume Next inside the loop replaces it for the rest of
        ' the procedure.
        On Error GoTo L2
        ' Moving to the last row before reading RecordCount makes the count cover every row. An
        ' empty table either errors here, which jumps to L2, or gives a count of 0, which goes to
        ' L2 below.
        rscfm.MoveLast()
        Dim ElemCfm As Int16 = 0
        Dim ElemCfm1 As Double = 0
        Dim ElemCfm2 As Double = 0
        Dim ElemCfm3 As Double = 0
        Dim DispIniziale As Decimal = 0
        Dim DispFinale As Decimal = 0
        ' ElemCfm is Int16, so a count above 32767 overflows. That error is caught by the handler
        ' and also lands on L2.
        ElemCfm = rscfm.RecordCount
        If ElemCfm = 0 Then
            GoTo L2
        End If
        rscfm.MoveFirst()
        Do While rscfm.EOF = False
            ' The bank row is not a schedule source; its balances are read after the loop. Going
            ' to L1 still marks it done. LCase makes this match ignore letter case.
            If LCase(rscfm.Fields("descrizione").Value) = "banca" Then
                GoTo L1
            End If
            If rscfm.Fields("fatto").Value <> False Then
                GoTo l1
            End If


            ' descrizione is used both as the name of the table to open and as the key of the
            ' Select Case branches below, so a listing row must name its table exactly as a Case
            ' spells it.
            TblInput = rscfm.Fields("descrizione").Value
            sql = "scadenzemensili"
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' From here on, a failing Open, a MoveLast on an empty table or a bad field read is
            ' skipped rather than ending the run. This holds until the handler set before the
            ' cleanup deletes.
            On Error Resume Next
            rrcd0.MoveLast()
            'quindi da qui cossole privateinetto trova scadenze selezionate per l'elaborazione
            On Error Resume Next
            rrcd1.MoveLast()
            'quindi da qui cossole privateinetto trova scadenze selezionate per l'elaborazione
            ElemCfm1 = rrcd0.RecordCount
            ElemCfm2 = rrcd1.RecordCount
            ' An empty source table is closed and its listing row is still flagged done through
            ' L1.
            If ElemCfm1 = 0 Then
                rrcd0.Close()
                GoTo l1
            End If
            rrcd0.MoveFirst()
            Do While rrcd0.EOF = False
                ' Picks the date that decides the month. Most tables use DataPagamento, while
                ' PortafoglioCrediti and the three Proventi tables use iddata. The last four cases
                ' also drop rows dated before DataDef by going to L0.
                Select Case rscfm.Fields("descrizione").Value
                    Case "AltriPagamenti"
                        mm = Month(rrcd0.Fields("DataPagamento").Value)
                        AA = Year(rrcd0.Fields("DataPagamento").Value)
                    Case "AltriDebitiPagamenti"
                        mm = Month(rrcd0.Fields("DataPagamento").Value)
                        AA = Year(rrcd0.Fields("DataPagamento").Value)


                    Case "BudgetPagamenti"
                        mm = Month(rrcd0.Fields("DataPagamento").Value)
                        AA = Year(rrcd0.Fields("DataPagamento").Value)

                    Case "F24Pagamenti"
                        mm = Month(rrcd0.Fields("DataPagamento").Value)
                        AA = Year(rrcd0.Fields("DataPagamento").Value)

                    Case "FornitoriAcquistiPagamenti"
                        mm = Month(rrcd0.Fields("DataPagamento").Value)
                        AA = Year(rrcd0.Fields("DataPagamento").Value)

                    Case "FornitoriPagamenti"
                        mm = Month(rrcd0.Fields("DataPagamento").Value)
                        AA = Year(rrcd0.Fields("DataPagamento").Value)

                    Case "PortafoglioSbf"
                        mm = Month(rrcd0.Fields("DataPagamento").Value)
                        AA = Year(rrcd0.Fields("DataPagamento").Value)

                    Case "PortafoglioCrediti"
                        mm = Month(rrcd0.Fields("iddata").Value)
                        AA = Year(rrcd0.Fields("iddata").Value)

                    Case "MutuiRate"
                        mm = Month(rrcd0.Fields("DataPagamento").Value)
                        AA = Year(rrcd0.Fields("DataPagamento").Value)

                    Case "ClientiIncassi"
                        mm = Month(rrcd0.Fields("DataPagamento").Value)
                        AA = Year(rrcd0.Fields("DataPagamento").Value)

                    Case "BudgetVenditeIncassi"
                        mm = Month(rrcd0.Fields("DataPagamento").Value)
                        AA = Year(rrcd0.Fields("DataPagamento").Value)

                    Case "ScadenzeIncassi"
                        mm = Month(rrcd0.Fields("DataPagamento").Value)
                        AA = Year(rrcd0.Fields("DataPagamento").Value)

                    Case "ProgettiDettaglioImmobilizziPagamenti"
                        ' Only rows strictly before DataDef are dropped; a row dated exactly
                        ' DataDef is kept.
                        If rrcd0.Fields("DataPagamento").Value < DataDef Then GoTo L0
                        mm = Month(rrcd0.Fields("DataPagamento").Value)
                        AA = Year(rrcd0.Fields("DataPagamento").Value)

                    Case "ProventiForfait"
                        If rrcd0.Fields("iddata").Value < DataDef Then GoTo L0
                        mm = Month(rrcd0.Fields("iddata").Value)
                        AA = Year(rrcd0.Fields("iddata").Value)

                    Case "ProventiPartners"
                        If rrcd0.Fields("iddata").Value < DataDef Then GoTo L0
                        mm = Month(rrcd0.Fields("iddata").Value)
                        AA = Year(rrcd0.Fields("iddata").Value)

                    Case "ProventiRicavi"
                        If rrcd0.Fields("iddata").Value < DataDef Then GoTo L0
                        mm = Month(rrcd0.Fields("iddata").Value)
                        AA = Year(rrcd0.Fields("iddata").Value)

                    Case Else
                End Select

                ' Month and year come from Month and Year, so they are whole numbers and
                ' concatenate without decimals, giving a filter such as mese = 3 and anno followed
                ' by the year.
                sql = "select * from scadenzemensili where mese = " & mm & " and anno = " & AA

                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' EOF right after the open means no row exists yet for this month. A new row is
                ' added with the listed amount columns at 0, so later additions and subtractions
                ' work on numbers.
                If rrcd1.EOF = True Then

                    rrcd1.AddNew()

                    rrcd1.Fields("Mese").Value = mm
                    rrcd1.Fields("Anno").Value = AA

                    rrcd1.Fields("PortafoglioSbf").Value = 0
                    rrcd1.Fields("PortafoglioCrediti").Value = 0
                    rrcd1.Fields("ClientiIncassi").Value = 0
                    rrcd1.Fields("FornitoriPagamenti").Value = 0
                    rrcd1.Fields("FornitoriAcquistiPagamenti").Value = 0
                    rrcd1.Fields("F24Pagamenti").Value = 0
                    rrcd1.Fields("MutuiRate").Value = 0
                    rrcd1.Fields("AltriPagamenti").Value = 0
                    rrcd1.Fields("BudgetPagamenti").Value = 0

                    rrcd1.Fields("DispFinale").Value = 0
                    rrcd1.Fields("DispIniziale").Value = 0

                    ' In a new row the column is set to the source amount, not added to it.
                    ' ImportoPagato is then subtracted, so only the outstanding part counts:
                    ' ImportoPagamento 1000 with ImportoPagato 400 stores 600. Some sources share
                    ' a column: AltriDebitiPagamenti goes into AltriPagamenti,
                    ' ProgettiDettaglioImmobilizziPagamenti into FornitoriAcquistiPagamenti, and
                    ' the three Proventi tables into PortafoglioSbf, PortafoglioCrediti and
                    ' ClientiIncassi.
                    Select Case rscfm.Fields("descrizione").Value
                        Case "AltriPagamenti"
                            ' Each amount is applied only when IsNt returns False for it, so
                            ' either part can be left out independently of the other.
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("AltriPagamenti").Value = rrcd0.Fields("ImportoPagamento").Value
                            End If
                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("AltriPagamenti").Value = rrcd1.Fields("AltriPagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If
                        Case "AltriDebitiPagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("AltriPagamenti").Value = rrcd0.Fields("ImportoPagamento").Value
                            End If
                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("AltriPagamenti").Value = rrcd1.Fields("AltriPagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If


                        Case "BudgetPagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("BudgetPagamenti").Value = rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then

                                rrcd1.Fields("BudgetPagamenti").Value = rrcd1.Fields("BudgetPagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "F24Pagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("F24Pagamenti").Value = rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("F24Pagamenti").Value = rrcd1.Fields("F24Pagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "FornitoriAcquistiPagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("FornitoriAcquistiPagamenti").Value = rrcd0.Fields("ImportoPagamento").Value
                            End If
                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("FornitoriAcquistiPagamenti").Value = rrcd1.Fields("FornitoriAcquistiPagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If
                        Case "FornitoriPagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("FornitoriPagamenti").Value = rrcd0.Fields("ImportoPagamento").Value
                            End If
                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("FornitoriPagamenti").Value = rrcd1.Fields("FornitoriPagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If
                        Case "PortafoglioSbf"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("PortafoglioSbf").Value = rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("PortafoglioSbf").Value = rrcd1.Fields("PortafoglioSbf").Value - rrcd0.Fields("ImportoPagato").Value
                            End If
                        Case "PortafoglioCrediti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("PortafoglioCrediti").Value = rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("PortafoglioCrediti").Value = rrcd1.Fields("PortafoglioCrediti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If


                        Case "MutuiRate"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("MutuiRate").Value = rrcd0.Fields("ImportoPagamento").Value
                            End If
                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("MutuiRate").Value = rrcd1.Fields("MutuiRate").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "ClientiIncassi"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("ClientiIncassi").Value = rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("ClientiIncassi").Value = rrcd1.Fields("ClientiIncassi").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "BudgetVenditeIncassi"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("BudgetVenditeIncassi").Value = rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("BudgetVenditeIncassi").Value = rrcd1.Fields("BudgetVenditeIncassi").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "ProgettiDettaglioImmobilizziPagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("FornitoriAcquistiPagamenti").Value = rrcd0.Fields("ImportoPagamento").Value
                            End If
                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("FornitoriAcquistiPagamenti").Value = rrcd1.Fields("FornitoriAcquistiPagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If
                        Case "ProventiForfait"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                ' For the Proventi tables the guard tests ImportoPagamento, but
                                ' the amount written is the source row's importo field.
                                rrcd1.Fields("PortafoglioSbf").Value = rrcd0.Fields("importo").Value
                            End If
                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("PortafoglioSbf").Value = rrcd1.Fields("PortafoglioSbf").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "ProventiPartners"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("PortafoglioCrediti").Value = rrcd0.Fields("importo").Value
                            End If
                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("PortafoglioCrediti").Value = rrcd1.Fields("PortafoglioCrediti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "ProventiRicavi"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("ClientiIncassi").Value = rrcd0.Fields("importo").Value
                            End If
                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("ClientiIncassi").Value = rrcd1.Fields("ClientiIncassi").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                    End Select
                Else
                    ' An existing month row is added to, so every row from any source that falls
                    ' in the same month accumulates. For example, unpaid FornitoriPagamenti rows
                    ' of 300 and 200 give 300 on the first, creating the row, and then 500. An
                    ' AltriDebitiPagamenti row of 50 in that month raises AltriPagamenti by 50.
                    rrcd1.MoveFirst()
                    Select Case rscfm.Fields("descrizione").Value
                        Case "AltriPagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("AltriPagamenti").Value = rrcd1.Fields("AltriPagamenti").Value + rrcd0.Fields("ImportoPagamento").Value
                            End If
                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("AltriPagamenti").Value = rrcd1.Fields("AltriPagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If
                        Case "AltriDebitiPagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("AltriPagamenti").Value = rrcd1.Fields("AltriPagamenti").Value + rrcd0.Fields("ImportoPagamento").Value
                            End If
                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("AltriPagamenti").Value = rrcd1.Fields("AltriPagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "BudgetPagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("BudgetPagamenti").Value = rrcd1.Fields("BudgetPagamenti").Value + rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("BudgetPagamenti").Value = rrcd1.Fields("BudgetPagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "F24Pagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("F24Pagamenti").Value = rrcd1.Fields("F24Pagamenti").Value + rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("F24Pagamenti").Value = rrcd1.Fields("F24Pagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "FornitoriAcquistiPagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("FornitoriAcquistiPagamenti").Value = rrcd1.Fields("FornitoriAcquistiPagamenti").Value + rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("FornitoriAcquistiPagamenti").Value = rrcd1.Fields("FornitoriAcquistiPagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "FornitoriPagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("FornitoriPagamenti").Value = rrcd1.Fields("FornitoriPagamenti").Value + rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("FornitoriPagamenti").Value = rrcd1.Fields("FornitoriPagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If
                        Case "PortafoglioSbf"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("PortafoglioSbf").Value = rrcd1.Fields("PortafoglioSbf").Value + rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("PortafoglioSbf").Value = rrcd1.Fields("PortafoglioSbf").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "PortafoglioCrediti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("PortafoglioCrediti").Value = rrcd1.Fields("PortafoglioCrediti").Value + rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("PortafoglioCrediti").Value = rrcd1.Fields("PortafoglioCrediti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If


                        Case "MutuiRate"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("MutuiRate").Value = rrcd1.Fields("MutuiRate").Value + rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("MutuiRate").Value = rrcd1.Fields("MutuiRate").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "ClientiIncassi"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("ClientiIncassi").Value = rrcd1.Fields("ClientiIncassi").Value + rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("ClientiIncassi").Value = rrcd1.Fields("ClientiIncassi").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "BudgetVenditeIncassi"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("BudgetVenditeIncassi").Value = rrcd1.Fields("BudgetVenditeIncassi").Value + rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("BudgetVenditeIncassi").Value = rrcd1.Fields("BudgetVenditeIncassi").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "ProgettiDettaglioImmobilizziPagamenti"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("FornitoriAcquistiPagamenti").Value = rrcd1.Fields("FornitoriAcquistiPagamenti").Value + rrcd0.Fields("ImportoPagamento").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("FornitoriAcquistiPagamenti").Value = rrcd1.Fields("FornitoriAcquistiPagamenti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If
                        Case "ProventiForfait"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("PortafoglioSbf").Value = rrcd1.Fields("PortafoglioSbf").Value + rrcd0.Fields("importo").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("PortafoglioSbf").Value = rrcd1.Fields("PortafoglioSbf").Value - rrcd0.Fields("ImportoPagato").Value
                            End If
                        Case "ProventiPartners"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("PortafoglioCrediti").Value = rrcd1.Fields("PortafoglioCrediti").Value + rrcd0.Fields("importo").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("PortafoglioCrediti").Value = rrcd1.Fields("PortafoglioCrediti").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                        Case "ProventiRicavi"
                            If IsNt(rrcd0.Fields("ImportoPagamento").Value) = False Then
                                rrcd1.Fields("ClientiIncassi").Value = rrcd1.Fields("ClientiIncassi").Value + rrcd0.Fields("importo").Value
                            End If

                            If IsNt(rrcd0.Fields("ImportoPagato").Value) = False Then
                                rrcd1.Fields("ClientiIncassi").Value = rrcd1.Fields("ClientiIncassi").Value - rrcd0.Fields("ImportoPagato").Value
                            End If

                    End Select
                End If

                ' The month row is written and closed after each source row. Because the next
                ' source row reopens its month with a fresh query, it sees the totals just
                ' written.
                rrcd1.Update()
                rrcd1.Close()
' L0 is where date-filtered rows arrive; it advances the source without touching ScadenzeMensili.
L0:
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
L1:
            ' Processed, empty, bank and already-flagged listing rows all reach L1, and each gets
            ' fatto set True.
            rscfm.Fields("fatto").Value = True
            rscfm.Update()

            rscfm.MoveNext()
        Loop
L2:

        TblInput = "Banca"
        ' The starting balance is the sum over all Banca rows of FidoCassa, SaldoCC0, SaldoSbf,
        ' SaldoAf and SaldoAc. Two banks whose five fields total 1000 and 500 give 1500. Under
        ' Resume Next, an addition that raises an error is skipped and leaves that amount out.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim fidotot As Decimal = 0
        On Error Resume Next
        rrcd0.MoveLast()

        ElemCfm2 = rrcd0.RecordCount
        ' With no bank rows the total stays 0, so the running balance starts from 0.
        If ElemCfm2 = 0 Then
            GoTo l5
        End If
        On Error Resume Next
        rrcd0.MoveFirst()
        Do While rrcd0.EOF = False
            fidotot = fidotot + rrcd0.Fields("FidoCassa").Value
            fidotot = fidotot + rrcd0.Fields("SaldoCC0").Value
            fidotot = fidotot + rrcd0.Fields("SaldoSbf").Value
            fidotot = fidotot + rrcd0.Fields("SaldoAf").Value
            fidotot = fidotot + rrcd0.Fields("SaldoAc").Value

            rrcd0.MoveNext()
        Loop
        ' qui gestisce fido cassa sc bf sc af e accroci resid per disp inizziale
l5:

        TblInput = "DatiGenerali"
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        ' DataDef is overwritten here with DataCons from the first DatiGenerali row and split into
        ' month and year.
        DataDef = rrcd0.Fields("DataCons").Value
        mm = Month(DataDef)
        AA = Year(DataDef)
        rrcd0.Close()
        rscfm.Close()
        rscfm = Nothing

        rrcd0.Close()
        On Error GoTo L3
        ' cancella record mesi antecrdenti al 2006 2007
        sql = "delete FROM ScadenzeMensili where  anno < 2007"
        EseguiSqlComm(sql)
        sql = "delete FROM ScadenzeMensili where Anno  = 2007 and mese < 6"
        EseguiSqlComm(sql)
        ' Ordering by Anno and then mese is what makes the carry-forward chronological. A month
        ' with no source rows has no row, so the balance passes straight from the previous month
        ' to the next one present.
        sql = "SELECT  * FROM ScadenzeMensili ORDER BY Anno, mese"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        'domanda qui ora ricalcola disp iniz e finale
        DispIniziale = fidotot
        DispFinale = DispIniziale
        rrcd1.MoveFirst()
        Do While rrcd1.EOF = False
            ' Each month opens with the previous month's closing value; the first month opens with
            ' the bank total.
            rrcd1.Fields("DispIniziale").Value = DispFinale
            ' Closing value = opening + PortafoglioSbf + PortafoglioCrediti + ClientiIncassi −
            ' FornitoriPagamenti − FornitoriAcquistiPagamenti − F24Pagamenti − MutuiRate −
            ' AltriPagamenti − BudgetPagamenti. For example, opening 1500, Sbf 200, Crediti 0,
            ' Clienti 300 and payments totalling 400 give 1600, which opens the next month.
            ' BudgetVenditeIncassi is filled above but is not part of this sum.
            DispFinale = rrcd1.Fields("DispIniziale").Value + rrcd1.Fields("PortafoglioSbf").Value + rrcd1.Fields("PortafoglioCrediti").Value + rrcd1.Fields("ClientiIncassi").Value - rrcd1.Fields("FornitoriPagamenti").Value - rrcd1.Fields("FornitoriAcquistiPagamenti").Value - rrcd1.Fields("F24Pagamenti").Value - rrcd1.Fields("MutuiRate").Value - rrcd1.Fields("AltriPagamenti").Value - rrcd1.Fields("BudgetPagamenti").Value
            rrcd1.Fields("DispFinale").Value = DispFinale

            rrcd1.Update()
            rrcd1.MoveNext()
        Loop

        rrcd1.Close()

        Close_rrcd()
        Exit Sub
L3:
        ' Every error after the cleanup handler is set resumes at the next statement, so the
        ' deletes and the balance pass behave as under Resume Next.
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds the customer receipt entries, tagged IdTipo 11, from ClientiIncassi. It empties
    ''' PortafoglioCrediti and ScadenzeIncassi, then routes each row dated after DataDef into one of
    ''' them according to its payment condition, keeping one row per date.
    ''' </summary>
    Public Sub Calcola_crediti()

        ' Row counts of the four recordsets, taken after a MoveLast; they are Int16.
        Dim n0 As Int16
        Dim n1 As Int16
        Dim n2 As Int16
        Dim n3 As Int16

        Dim idx As Int16


        TblInput = "contatorepd"
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        ' As in Calcola_scadenze_mese, DataDef is the cutoff: receipts dated on or before it are
        ' not routed. No handler is set yet, so an empty contatorepd raises to the caller.
        DataDef = rrcd0.Fields("iddate").Value
        rrcd0.Close()

        ' idx is both the IdTabella looked up in ElencoFilesscadenze and the IdTipo written on the
        ' rows this procedure creates.
        idx = 11
        tblinput = "ElencoFilesscadenze"
        '** importante il record della tblinput filescadenze corrispondente al tipo credito ( va modificato se qst cambia ID

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()

        ' Linear scan for the listing row. If none matches, the loop ends and the jump to l1
        ' closes the table without flagging anything.
        Do While rrcd0.EOF = False
            If rrcd0.Fields("IdTabella").Value = idx Then
                GoTo l0
            End If
            rrcd0.MoveNext()
        Loop
Goto l1:
l0:
        ' Calcola_scadenze_mese clears every flag before its own loop, so this mark does not make
        ' that procedure skip the row.
        rrcd0.Fields("fatto").Value = True
        rrcd0.Update()
l1:
        rrcd0.Close()

        tblinput1 = "PortafoglioCrediti"
        TblInput3 = "ScadenzeIncassi"
        TblInput = "ClientiIncassi"
        TblInput2 = "CondizioniPagamento"
        ' rrcd0 holds the receipts read, rrcd1 PortafoglioCrediti, rrcd2 CondizioniPagamento and
        ' rrcd3 ScadenzeIncassi.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd1.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd3.Open(TblInput3, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        n0 = 0
        n1 = 0
        n2 = 0
        n3 = 0

        ' Resume Next stays in force for the rest of the procedure. A MoveLast on an empty table
        ' errors, the error is passed over, and the count is then read.
        On Error Resume Next : rrcd0.MoveLast()
        On Error Resume Next : rrcd1.MoveLast()
        On Error Resume Next : rrcd2.MoveLast()
        On Error Resume Next : rrcd3.MoveLast()

        n0 = rrcd0.RecordCount
        n1 = rrcd1.RecordCount
        n2 = rrcd2.RecordCount
        n3 = rrcd3.RecordCount

        ' Every row of PortafoglioCrediti and ScadenzeIncassi is deleted whatever its IdTipo,
        ' including the IdTipo 12 rows made by Calcola_Budget_Incassi. That procedure must
        ' therefore run after this one for its rows to survive.
        If n1 = 0 Then GoTo l3
        rrcd1.MoveFirst()
        Do While rrcd1.EOF = False
            rrcd1.Delete(AffectEnum.adAffectCurrent)
            rrcd1.MoveNext()
        Loop
l3:
        If n3 = 0 Then GoTo l4
        rrcd3.MoveFirst()
        Do While rrcd3.EOF = False
            rrcd3.Delete(AffectEnum.adAffectCurrent)
            rrcd3.MoveNext()
        Loop
l4:
        ' ricontra
        n1 = 0 : n3 = 0
        On Error Resume Next : rrcd1.MoveLast() : On Error Resume Next : rrcd3.MoveLast()
        n1 = rrcd1.RecordCount : n3 = rrcd3.RecordCount

        ' With no receipts the procedure goes straight to the final close, leaving both target
        ' tables empty.
        If n0 = 0 Then GoTo l9


        rrcd0.MoveFirst()
        Do While rrcd0.EOF = False

            ' The payment condition with the receipt's IDPagamento is searched from the top. A
            ' match jumps to l7 with rrcd2 positioned on that condition.
            rrcd2.MoveFirst()
            Do While rrcd2.EOF = False

                If rrcd2.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value Then
                    GoTo l7
                End If

                rrcd2.MoveNext()
            Loop
            ' When no condition matches, the user is told, and filtering on condition 4 positions
            ' rrcd2 on that condition so the receipt is still routed.
            MsgBox(ModuleTraduzioni.S_QInserisciModPag())
            rrcd2.Filter = "idpagamento = 4"
l7:

' IdTipoRimessa 2 sends the receipt to PortafoglioCrediti, keyed on iddata. Any other value sends
' it to ScadenzeIncassi, keyed on DataPagamento.
testo3:     If rrcd2.Fields("IdTipoRimessa").Value = 2 Then GoTo testo2
            '***************

            If rrcd0.Fields("iddata").Value <= DataDef Then GoTo l5
            ' Receipts whose iddata is on or before DataDef have already gone to l5. The scan
            ' looks for a ScadenzeIncassi row with the same date and IdTipo 11.
            rrcd3.MoveFirst()
            Do While rrcd3.EOF = False
                If rrcd3.Fields("iddata").Value = rrcd0.Fields("DataPagamento").Value Then
                    If rrcd3.Fields("IdTipo").Value = idx Then
                        GoTo l2
                    End If
                End If
                rrcd3.MoveNext()
            Loop
            ' Without a match, a new row is created for that date. A later receipt on the same
            ' DataPagamento adds to it, so receipts of 100 and 250 end as one row of 350.
            rrcd3.AddNew()
            rrcd3.Fields("iddata").Value = rrcd0.Fields("DataPagamento").Value
            rrcd3.Fields("DataPagamento").Value = rrcd0.Fields("DataPagamento").Value
            rrcd3.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value
            rrcd3.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
            rrcd3.Fields("IdTipo").Value = idx
            rrcd3.Update()
            GoTo l5
l2:
            rrcd3.Fields("DataPagamento").Value = rrcd3.Fields("DataPagamento").Value
            rrcd3.Fields("ImportoPagamento").Value = rrcd3.Fields("ImportoPagamento").Value + rrcd0.Fields("ImportoPagamento").Value
            ' IdBanca is overwritten on each merge, so a merged row carries the bank of the last
            ' receipt added.
            rrcd3.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
            rrcd3.Update()
            GoTo l5

testo2:
            '**************************
            If rrcd0.Fields("iddata").Value <= DataDef Then GoTo l5
            ' Same merge-or-add logic on PortafoglioCrediti, keyed on iddata. A new row's
            ' DataPagamento is set equal to its iddata.
            rrcd1.MoveFirst()
            Do While rrcd1.EOF = False
                If rrcd1.Fields("iddata").Value = rrcd0.Fields("iddata").Value Then
                    If rrcd1.Fields("IdTipo").Value = idx Then
                        GoTo l8
                    End If
                End If
                rrcd1.MoveNext()
            Loop
            rrcd1.AddNew()
            rrcd1.Fields("iddata").Value = rrcd0.Fields("iddata").Value
            rrcd1.Fields("DataPagamento").Value = rrcd0.Fields("iddata").Value
            rrcd1.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value
            rrcd1.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
            ' The literal 11 matches idx, so later receipts on the same iddata find and merge into
            ' this row.
            rrcd1.Fields("IdTipo").Value = 11
            rrcd1.Update()
            GoTo l5
l8:
            rrcd1.Fields("DataPagamento").Value = rrcd1.Fields("iddata").Value
            rrcd1.Fields("ImportoPagamento").Value = rrcd1.Fields("ImportoPagamento").Value + rrcd0.Fields("ImportoPagamento").Value
            rrcd1.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
            rrcd1.Update()

l5:
            ' The fallback's filter on condition 4 is dropped, so the next row scans all conditions.
            rrcd2.Filter = ""
            rrcd2.Requery()
            rrcd0.MoveNext()
        Loop

l9:
        Close_rrcd()
    End Sub


    ''' <summary>
    ''' Adds the budgeted sales receipts to ScadenzeIncassi or PortafoglioCrediti with IdTipo 12. It
    ''' uses the same condition-based routing and per-date merging as Calcola_crediti, but does not
    ''' empty the tables first.
    ''' </summary>
    Sub Calcola_Budget_Incassi()

        Dim n0 As Int16
        Dim n1 As Int16
        Dim n2 As Int16
        Dim n3 As Int16
        'rrcd0 = tabella mastro
        'rrcd1 = scadenziario pagamenti
        'rrcd2 = condizioni di pagamento
        'rrcd3 = storici scadenziario pagamenti


        TblInput = "contatorepd"
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        DataDef = rrcd0.Fields("iddate").Value
        rrcd0.Close()

        ' idx 12 is both the listing row to flag and the IdTipo of the rows created, which keeps
        ' budget totals apart from the IdTipo 11 receipts on the same date.
        Dim idx As Int16 = 12

        tblinput = "ElencoFilesscadenze"
        '** importante il record della tblinput filescadenze corrispondente al tipo credito ( va modificato se qst cambia ID

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        Do While rrcd0.EOF = False
            If rrcd0.Fields("IdTabella").Value = idx Then
                GoTo l0
            End If
            rrcd0.MoveNext()
        Loop
        GoTo l1:
l0:
        rrcd0.Fields("fatto").Value = True
        rrcd0.Update()
l1:
        rrcd0.Close()

        tblinput1 = "PortafoglioCrediti"
        TblInput3 = "ScadenzeIncassi"
        TblInput = "BudgetVenditeIncassi"
        TblInput2 = "CondizioniPagamento"
        ' Going by the code, rrcd0 holds BudgetVenditeIncassi, rrcd1 PortafoglioCrediti, rrcd2
        ' CondizioniPagamento and rrcd3 ScadenzeIncassi.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd1.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd3.Open(TblInput3, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        n0 = 0
        n1 = 0
        n2 = 0
        n3 = 0

        ' can tutti i recordset e ne legge i records
        On Error Resume Next : rrcd0.MoveLast()
        On Error Resume Next : rrcd1.MoveLast()
        On Error Resume Next : rrcd2.MoveLast()
        On Error Resume Next : rrcd3.MoveLast()

        n0 = rrcd0.RecordCount
        n1 = rrcd1.RecordCount
        n2 = rrcd2.RecordCount
        n3 = rrcd3.RecordCount

        ' Nothing is deleted here. Existing IdTipo 12 rows on a matching date are added to, so a
        ' budget receipt of 500 becomes 1000 if this runs twice without Calcola_crediti's emptying
        ' in between.
        If n0 = 0 Then GoTo l9


        rrcd0.MoveFirst()
        Do While rrcd0.EOF = False

            ' Filtering rrcd2 to the receipt's IDPagamento means the scan sees only matching
            ' conditions. An empty result leads to the message and the fallback to condition 4.
            ' The filter is replaced for every receipt, so it is not cleared at l5.
            rrcd2.Filter = "idpagamento = " & rrcd0.Fields("IDPagamento").Value
            rrcd2.MoveFirst()
            Do While rrcd2.EOF = False

                If rrcd2.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value Then
                    GoTo l2
                End If

                rrcd2.MoveNext()
            Loop
            MsgBox(ModuleTraduzioni.S_QInserisciModPag())
            rrcd2.Filter = "idpagamento = 4"
l2:

            ' The routing rule is the same as in Calcola_crediti: IdTipoRimessa 2 goes to
            ' PortafoglioCrediti, anything else to ScadenzeIncassi.
            If rrcd2.Fields("IdTipoRimessa").Value = 2 Then GoTo l15
            '***************

            If rrcd0.Fields("DataPagamento").Value <= DataDef Then GoTo l5
            ' On this path the cutoff is tested on DataPagamento, while Calcola_crediti tests
            ' iddata; the merge key is DataPagamento in both.
            rrcd3.MoveFirst()
            Do While rrcd3.EOF = False
                If rrcd3.Fields("iddata").Value = rrcd0.Fields("DataPagamento").Value Then
                    If rrcd3.Fields("IdTipo").Value = idx Then
                        GoTo l3
                    End If
                End If
                rrcd3.MoveNext()
            Loop
            rrcd3.AddNew()
            rrcd3.Fields("iddata").Value = rrcd0.Fields("DataPagamento").Value
            rrcd3.Fields("DataPagamento").Value = rrcd0.Fields("DataPagamento").Value
            rrcd3.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value
            rrcd3.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
            rrcd3.Fields("IdTipo").Value = idx
            rrcd3.Update()
            GoTo l5
l3:
            rrcd3.Fields("DataPagamento").Value = rrcd3.Fields("DataPagamento").Value
            rrcd3.Fields("ImportoPagamento").Value = rrcd3.Fields("ImportoPagamento").Value + rrcd0.Fields("ImportoPagamento").Value
            rrcd3.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
            rrcd3.Update()
            GoTo l5
l15:

            '**************************
            If rrcd0.Fields("iddata").Value <= DataDef Then GoTo l5
            ' The PortafoglioCrediti path tests and merges on iddata and copies it into
            ' DataPagamento on new rows.
            rrcd1.MoveFirst()
            Do While rrcd1.EOF = False
                If rrcd1.Fields("iddata").Value = rrcd0.Fields("iddata").Value Then
                    If rrcd1.Fields("IdTipo").Value = idx Then
                        GoTo l4
                    End If
                End If
                rrcd1.MoveNext()
            Loop
            rrcd1.AddNew()
            rrcd1.Fields("iddata").Value = rrcd0.Fields("iddata").Value
            rrcd1.Fields("DataPagamento").Value = rrcd0.Fields("iddata").Value
            rrcd1.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value
            rrcd1.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
            rrcd1.Fields("IdTipo").Value = idx
            rrcd1.Update()
            GoTo l5
l4:
            rrcd1.Fields("DataPagamento").Value = rrcd1.Fields("iddata").Value
            rrcd1.Fields("ImportoPagamento").Value = rrcd1.Fields("ImportoPagamento").Value + rrcd0.Fields("ImportoPagamento").Value
            rrcd1.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
            rrcd1.Update()
l5:
            ' Requery reloads the conditions under the current filter before the next receipt sets
            ' its own filter.
            rrcd2.Requery()
            rrcd0.MoveNext()
        Loop

l9:
        Close_rrcd()
    End Sub


    '*****************************************
    '*
    '* QUI NON DEVE ESSERE FATTO QUASI NULLAA
    '*
    '*******************************************
    Public Sub F24_Calcola()

        tblinput1 = "F24Pagamenti"
        rrcd0.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Resume Next covers the whole procedure. On an empty table the failing MoveFirst is
        ' passed over and EOF ends the loop at once.
        On Error Resume Next : rrcd0.MoveFirst()
        Do While rrcd0.EOF = False
            ' A paid row jumps past both the recompute and its Update, so its amount is never
            ' changed here.
            If rrcd0.Fields("pagato").Value = True Then GoTo l2
            ' Starting from 0 makes each call produce a fresh sum, so running it again gives the
            ' same amount instead of adding onto the old one.
            rrcd0.Fields("ImportoPagamento").Value = 0


            'totalizza
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("ErImpo1").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("ErImpo2").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("ErImpo3").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("ErImpo4").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("ErImpo5").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("ErImpo6").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("ErImpo7").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("ErImpo8").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("ErImpo9").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("InpsImpo1").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("InpsImpo2").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("InpsImpo3").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("InpsImpo4").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("RegImpo1").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("RegImpo2").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("RegImpo3").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("RegImpo4").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("RegImpo5").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("RegImpo6").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("RegImpo7").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("InailImpo1").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("InailImpo2").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("InailImpo3").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("AltriImpo1").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("AltriImpo2").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + rrcd0.Fields("AltriImpo3").Value
            ' sottrae poste a credito
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrErImpo1").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrErImpo2").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrErImpo3").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrErImpo4").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrErImpo5").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrErImpo6").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrErImpo7").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrErImpo8").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrErImpo9").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrInpsImpo1").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrInpsImpo2").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrInpsImpo3").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrInpsImpo4").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrRegImpo1").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrRegImpo2").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrRegImpo3").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrRegImpo4").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrRegImpo5").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrRegImpo6").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrRegImpo7").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrInailImpo1").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrInailImpo2").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrInailImpo3").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrAltriImpo1").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrAltriImpo2").Value
            rrcd0.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value - rrcd0.Fields("CrAltriImpo3").Value
            ' One Update per row writes all 52 field changes together.
            rrcd0.Update()
l2:
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        Close_rrcd()
    End Sub

End Module
