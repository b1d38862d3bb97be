' Matches foreign-currency withdrawals to earlier receipts of the same account and currency,
' oldest first, so that each withdrawal gets a euro value at the rate of the receipt that funded
' it. ApplicaFifo works on two per-machine work tables, Entrate and Uscite with the NomePc suffix,
' and on the ledger table named by NomeContabilità. It copies grouped ledger withdrawals into
' Uscite, fills in currency codes and residuals, then walks the open receipts by currency, account
' and date and charges withdrawals against them in date order. A withdrawal larger than what is
' left of a receipt is split both in the ledger and in Uscite, and the two halves are linked by
' the NumFifo counter. Finally the euro totals per IdOrigine are written back onto the ledger
' withdrawal rows, while the shared recordsets rrcd0 to rrcd3 and RcdClone are closed by
' ChiudiRecordset if an error cuts the run short.
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Partial Module GestionecambiProgetto
    ''' <summary>
    ''' DataInizio and DataFine bound the ledger rows copied in. The date tested is DataReport when
    ''' Option5 is true and datatransazione otherwise. Only accounts that already have a receipt
    ''' with fatto = 0 in Entrate get withdrawals copied, so Entrate must be filled before this
    ''' runs. Any error jumps to L3.
    ''' </summary>
    Public Sub ApplicaFifo(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Progetto As Double, ByRef C_Valuta As Double)
        'PRIMA CREO LE BASI PER I CONTI CHE NON LE HANNO ALLA DATA
        On Error GoTo L3

        ' Each ledger group becomes one Uscite row. Deposits are summed into Entrate and
        ' EntrateEuro, and withdrawals into Uscite and UsciteEuro. Tasso and TassoResiduo start at
        ' 1 and the residuals at 0. numerotransazionetemp is stored in IdOrigineFifo, which the
        ' split step later uses to find the ledger rows behind the withdrawal.
        sql = "Insert into uscite" & NomePc
        sql = sql & vbCrLf & " (Data,"
        sql = sql & vbCrLf & " IdOrigine,"
        sql = sql & vbCrLf & " IdOrigineFifo,"
        sql = sql & vbCrLf & " numerotransazione,"
        sql = sql & vbCrLf & " idsede ,"
        sql = sql & vbCrLf & " idValuta ,"
        sql = sql & vbCrLf & " idConto ,"
        sql = sql & vbCrLf & " definito,"
        sql = sql & vbCrLf & " Entrate,"
        sql = sql & vbCrLf & " EntrateEuro,"
        sql = sql & vbCrLf & " Uscite,"
        sql = sql & vbCrLf & " UsciteEuro,"
        sql = sql & vbCrLf & " Tasso,"
        sql = sql & vbCrLf & " TassoResiduo,"
        sql = sql & vbCrLf & " Residuo,"
        sql = sql & vbCrLf & " ResiduoEuro,"
        sql = sql & vbCrLf & " Description)"
        sql = sql & vbCrLf & " SELECT"


        ' The same Option5 choice is repeated in the WHERE, GROUP BY and ORDER BY clauses. The
        ' selected date column has to appear in GROUP BY for this aggregate query to be valid.
        If Option5 Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        Else
            sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        End If
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdOrigine, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".numerotransazionetemp, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".numerotransazione, "

        sql = sql & vbCrLf & " " & NomeContabilità & ".idsede, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".definito,"


        sql = sql & vbCrLf & " SUM(" & NomeContabilità & ".ImportoDepositi) as Importodepositi,"
        sql = sql & vbCrLf & " SUM(" & NomeContabilità & ".EuroDepositi) as eurodepositi,"

        sql = sql & vbCrLf & " sum( " & NomeContabilità & ".ImportoPrelievi) AS ImportoPrelievi,"
        sql = sql & vbCrLf & " sum(" & NomeContabilità & ".EuroPrelievi) AS EuroPrelievi,"

        ' Constant values for Tasso, TassoResiduo, Residuo and ResiduoEuro, in the order of the
        ' insert column list.
        sql = sql & vbCrLf & " 1, 1, 0, 0,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".Description "
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " " & NomeContabilità & " "

        sql = sql & vbCrLf & " WHERE     "
        ' Only withdrawal rows are taken, and only for accounts that have an open receipt.
        ' Transactions already present in Entrate under the same numerotransazione and idsede are
        ' skipped. IdOrigine values already in Uscite are skipped too, so a second run does not
        ' insert them again.
        sql = sql & vbCrLf & " (importoprelievi > 0) "
        sql = sql & vbCrLf & " And Exists (SELECT     idConto"
        sql = sql & vbCrLf & "                     FROM          Entrate" & NomePc & " AS E"
        sql = sql & vbCrLf & "                     WHERE   E.fatto=0 and   (idConto = " & NomeContabilità & ".IDConto)) "
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        sql = sql & vbCrLf & "                   (SELECT     numerotransazione, idsede"
        sql = sql & vbCrLf & "                     FROM          Entrate" & NomePc & "  AS E"
        sql = sql & vbCrLf & "                     WHERE      (numerotransazione = " & NomeContabilità & ".NumeroTransazione) AND (idsede = " & NomeContabilità & ".IdSede)))"
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        sql = sql & vbCrLf & "                   (SELECT     IdOrigine"
        sql = sql & vbCrLf & "                     FROM          Uscite" & NomePc & "  AS E"
        sql = sql & vbCrLf & "                     WHERE      (idorigine = " & NomeContabilità & ".idorigine)))"
        sql = sql & vbCrLf & " and " & NomeContabilità & ".IDprogettorendiconto= " & Id_Progetto
        sql = sql & vbCrLf & " and " & NomeContabilità & ".IdValuta  > 1001  "
        sql = sql & vbCrLf & " and  (SezIva =0 or SezIva is null) "

        sql = sql & vbCrLf & " and "
        If Option5 Then
            sql = sql & NomeContabilità & ".DataReport"
        Else
            sql = sql & NomeContabilità & ".DataTransazione"
        End If
        sql = sql & vbCrLf & "  between  " & StringaData(DataInizio) & " and " & StringaData(DataFine)




        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        If Option5 Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        Else
            sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        End If
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdOrigine, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".numerotransazionetemp, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".numerotransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsede, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".definito, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta"

        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        If Option5 Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        Else
            sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        End If
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta    "
        cn.Execute(sql)

        ' Receipt residuals are computed for open rows. Then every receipt row, open or not, whose
        ' euro residual is zero or negative is deleted, which leaves only receipts with euro still
        ' to hand out.
        cn.Execute("update entrate" & NomePc & " set residuo = entrate-uscite where fatto = 0")
        cn.Execute("update entrate" & NomePc & " set residuoeuro = entrateeuro-usciteeuro  where fatto = 0")
        cn.Execute("delete from  entrate" & NomePc & " where residuoeuro < 0 or residuoeuro=0")

        With rrcd1
            ' Fills IsoValuta once per distinct currency id with the trimmed text from
            ' StringaValuta, with quotes doubled for the SQL literal. The matching pass later
            ' pairs receipts with withdrawals on this text rather than on idValuta.
            .Open("select idValuta from entrate" & NomePc & " group by idValuta", cn, 1, 2)
            P = 0 : PP = 0 : P1 = 0 : PP1 = 0
            If .EOF = False Then
                .MoveLast()
                ' P is the progress step per row: 4 rows give 25. PP goes back to P whenever
                ' adding another step would pass 100.
                P = 100 / .RecordCount
                .MoveFirst()
            End If
            Do Until .EOF = True
                sql = "update entrate" & NomePc & " set IsoValuta = '" & Replace(Trim(StringaValuta(.Fields("IdValuta").Value)), "'", "''") & "'  where idValuta= " & .Fields("IdValuta").Value
                cn.Execute(sql)
                If PP + P > 100 Then PP = P
                PP = PP + P
                .MoveNext()
            Loop
            .Close()
        End With


        'STAPPO TUTTI I CAMBI DELLE VALUTE DI USCITE
        With rrcd1
            .Open("select idValuta from uscite" & NomePc & " group by idValuta", cn, 1, 2)
            P = 0 : PP = 0 : P1 = 0 : PP1 = 0
            If .EOF = False Then
                .MoveLast()
                P = 100 / .RecordCount
                .MoveFirst()
            End If
            Do Until .EOF = True
                sql = "update uscite" & NomePc & " set IsoValuta = '" & Replace(StringaValuta(.Fields("IdValuta").Value), "'", "''") & "'  where idValuta= " & .Fields("IdValuta").Value
                cn.Execute(sql)
                If PP + P > 100 Then PP = P
                PP = PP + P
                .MoveNext()
            Loop
            .Close()
        End With

        ' Residuals of open rows are cleared and rebuilt from the totals now in place. For
        ' receipts this is entrate minus uscite, for withdrawals uscite minus entrate, both in
        ' currency and in euro.
        cn.Execute("update entrate" & NomePc & " set residuo = 0  where fatto = 0")
        cn.Execute("update entrate" & NomePc & " set residuoeuro = 0  where fatto = 0")

        cn.Execute("update entrate" & NomePc & " set residuo = entrate-uscite   where fatto = 0")
        cn.Execute("update entrate" & NomePc & " set residuoeuro = entrateeuro-usciteeuro   where fatto = 0")

        cn.Execute("update uscite" & NomePc & " set residuo = 0  where fatto = 0")
        cn.Execute("update uscite" & NomePc & " set residuoeuro = 0  where fatto = 0")

        cn.Execute("update uscite" & NomePc & " set residuo = uscite-entrate   where fatto = 0")
        cn.Execute("update uscite" & NomePc & " set residuoeuro = usciteeuro-entrateeuro  where fatto = 0 ")

        With rrcd0
            ' Open receipts are sorted by currency code, account and date, so within each account
            ' the oldest receipt is used up first. Cursor type 1 and lock type 2 are the ADO
            ' keyset and pessimistic values, which let rows be edited in place.
            .Open("select * from entrate" & NomePc & " where fatto=0 order by  isoValuta,idconto,data", cn, 1, 2)
            P = 0 : PP = 0 : P1 = 0 : PP1 = 0
            If .EOF = False Then
                .MoveLast()
                P = 100 / .RecordCount
                .MoveFirst()
            End If

            Do Until .EOF = True
                If .EOF Then Exit Do

                ' ImportoValuta and ImportoEuro hold what is left of this receipt while
                ' withdrawals are charged against it. Each charge also subtracts the same amounts
                ' from the stored Residuo and ResiduoEuro.
                ImportoValuta = .Fields("Residuo").Value

                ImportoEuro = .Fields("ResiduoEuro").Value


                MemoryValuta = .Fields("IsoValuta").Value

                If ImportoValuta <= 0 Then
                Else
                    ' Selects withdrawals of the same account and currency code that still have no
                    ' euro value (usciteeuro = 0), leaving out those whose transaction also
                    ' appears among the receipts. They are ordered oldest first, with IdOrigine
                    ' breaking ties on equal dates.
                    sql = "select * from uscite" & NomePc
                    sql = sql & vbCrLf & " where"
                    sql = sql & vbCrLf & "  (NOT EXISTS"
                    sql = sql & vbCrLf & "                   (SELECT     Numerotransazione, idsede"
                    sql = sql & vbCrLf & "                     FROM          Entrate" & NomePc & "  AS E"
                    sql = sql & vbCrLf & "                     WHERE      (Numerotransazione= uscite" & NomePc & " .Numerotransazione) and  (idsede= uscite" & NomePc & " .idsede)))"
                    sql = sql & vbCrLf & " AND (idconto = " & .Fields("idconto").Value & ")"
                    sql = sql & vbCrLf & " and"
                    sql = sql & vbCrLf & " (isoValuta='" & Replace(.Fields("IsoValuta").Value & "", "'", "''") & "')"
                    sql = sql & vbCrLf & " and"
                    sql = sql & vbCrLf & " (uscite > 0)"
                    sql = sql & vbCrLf & " and"
                    sql = sql & vbCrLf & " (usciteeuro = 0)"
                    sql = sql & vbCrLf & " order by data, IdOrigine"
                    rrcd1.Open(sql, cn, 1, 2)


                    ' P1 is the progress step per withdrawal. Both bars are shown on whichever of
                    ' the two budget report forms IsLd finds first.
                    If rrcd1.EOF = False Then
                        rrcd1.MoveLast()
                        P1 = 100 / rrcd1.RecordCount
                        rrcd1.MoveFirst()
                        If IsLd("Gestione_BudgetReportAndSAL") Then
                            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
                            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
                        ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
                            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
                        End If
                    End If

                    Do Until rrcd1.EOF = True

                        ' The walk ends when the account or currency code changes, or when the
                        ' receipt has no currency, euro or stored residual left.
                        If Not rrcd1.Fields("idconto").Value = .Fields("idconto").Value Then
                            Exit Do
                        End If
                        If Not rrcd1.Fields("IsoValuta").Value = .Fields("IsoValuta").Value Then
                            Exit Do
                        End If
                        If ImportoValuta <= 0 Then Exit Do

                        If ImportoEuro <= 0 Then Exit Do
                        If .Fields("Residuo").Value <= 0 Then Exit Do
                        ' A withdrawal whose ResiduoEuro is positive is left as it is, and the
                        ' walk moves on to the next one.
                        If rrcd1.Fields("ResiduoEuro").Value > 0 Then
                        Else

                            ResiduoValuta = 0.0#
                            ResiduoEuro = 0.0#
                            ' Compares what is left of the receipt with the whole withdrawal. The
                            ' cases are tested in order: greater than, equal to, and otherwise
                            ' less than.
                            Select Case ImportoValuta

                                ' The receipt is larger, so the whole withdrawal is charged at the
                                ' receipt's remaining rate. With 1000 left in currency and 800 in
                                ' euro, Tasso = 1.25. A withdrawal of 250 gets usciteeuro = 250 /
                                ' 1.25 = 200, leaving 750 and 600, which is still 1.25.
                                Case Is > rrcd1.Fields("Uscite").Value

                                    Proporzione = rrcd1.Fields("Uscite").Value / ImportoValuta
                                    rrcd1.Fields("Tasso").Value = ImportoValuta / ImportoEuro
                                    rrcd1.Fields("TassoResiduo").Value = rrcd1.Fields("Tasso").Value
                                    rrcd1.Fields("numerotransazionecassa").Value = .Fields("numerotransazione").Value
                                    rrcd1.Fields("idsedecassa").Value = .Fields("idsede").Value
                                    rrcd1.Fields("usciteeuro").Value = Math.Round(rrcd1.Fields("Uscite").Value / rrcd1.Fields("TassoResiduo").Value, 2)
                                    .Fields("Residuo").Value = .Fields("Residuo").Value - rrcd1.Fields("Uscite").Value
                                    .Fields("ResiduoEuro").Value = .Fields("ResiduoEuro").Value - rrcd1.Fields("usciteeuro").Value
                                    .Update()

                                    ImportoValuta = ImportoValuta - rrcd1.Fields("Uscite").Value
                                    ImportoEuro = ImportoEuro - rrcd1.Fields("usciteeuro").Value
                                    Cn_rrcd1Update(rrcd1)

                                ' Exact match: the charge is the same as above. The counters are
                                ' then zeroed, so the next withdrawal stops the walk at the
                                ' ImportoValuta test.
                                Case rrcd1.Fields("Uscite").Value
                                    Proporzione = rrcd1.Fields("Uscite").Value / ImportoValuta
                                    rrcd1.Fields("Tasso").Value = ImportoValuta / ImportoEuro


                                    rrcd1.Fields("TassoResiduo").Value = rrcd1.Fields("Tasso").Value()
                                    rrcd1.Fields("numerotransazionecassa").Value = .Fields("numerotransazione").Value
                                    rrcd1.Fields("idsedecassa").Value = .Fields("idsede").Value
                                    rrcd1.Fields("usciteeuro").Value = Math.Round(rrcd1.Fields("Uscite").Value / rrcd1.Fields("TassoResiduo").Value, 2)
                                    .Fields("Residuo").Value = .Fields("Residuo").Value - rrcd1.Fields("Uscite").Value
                                    .Fields("ResiduoEuro").Value = .Fields("ResiduoEuro").Value - rrcd1.Fields("usciteeuro").Value
                                    .Update()
                                    Cn_rrcd1Update(rrcd1)
                                    ImportoValuta = 0
                                    ImportoEuro = 0
                                ' The withdrawal is larger than what is left. The covered part
                                ' stays on this Uscite row, and the rest moves to a new Uscite row
                                ' that a later receipt can match.
                                Case Else

                                    ' Finds the ledger rows behind this withdrawal through
                                    ' IdOrigineFifo, which holds the numerotransazionetemp they
                                    ' were grouped by.
                                    sql = "Select * from " & NomeContabilità
                                    sql = sql & vbCrLf & "  WHERE    "
                                    sql = sql & vbCrLf & "  (numerotransazioneTemp =" & rrcd1.Fields("idoriginefifo").Value & ") "
                                    rrcd2.Open(sql, cn, 1, 2)

                                    ' Each split takes the next NumFifo value. It is stored as
                                    ' NumeroTransazioneTemp on the ledger copies and as
                                    ' IdOrigineFifo on the new Uscite row, so a further split of
                                    ' that row finds these copies through the query above.
                                    NumFifo = NumFifo + 1

                                    ' Proporzione is the covered share: 200 left against a 500
                                    ' withdrawal gives 0.4.
                                    Proporzione = ImportoValuta / rrcd1.Fields("Uscite").Value

                                    ' rrcd3 is opened on the ledger table only so that split rows
                                    ' can be appended through AddNew.
                                    sql = "Select * from " & NomeContabilità
                                    sql = sql & vbCrLf & "  WHERE    "
                                    sql = sql & vbCrLf & "  (numerotransazione =0) "
                                    rrcd3.Open(sql, cn, 1, 2)

                                    Do Until rrcd2.EOF


                                        rrcd3.AddNew()


                                        rrcd3.Fields("NumeroTransazioneTemp").Value = NumFifo
                                        rrcd3.Fields("numerotransazione").Value = rrcd2.Fields("numerotransazione").Value
                                        rrcd3.Fields("dataTransazione").Value = rrcd2.Fields("dataTransazione").Value
                                        rrcd3.Fields("dataFattura").Value = rrcd2.Fields("datafattura").Value
                                        rrcd3.Fields("idconto").Value = rrcd2.Fields("idconto").Value
                                        rrcd3.Fields("idContatto").Value = rrcd2.Fields("idContatto").Value
                                        rrcd3.Fields("IdValuta").Value = rrcd2.Fields("IdValuta").Value
                                        ' The copy takes the uncovered share, rounded to cents.
                                        ' The source row keeps its amount minus that same rounded
                                        ' share, so the two always add up to the original. For
                                        ' example, 500 at Proporzione 0.4 becomes 300 on the copy
                                        ' and 200 on the source row.
                                        rrcd3.Fields("importodepositi").Value = Math.Round(rrcd2.Fields("importodepositi").Value * (1 - Proporzione), 2)
                                        rrcd3.Fields("importoprelievi").Value = Math.Round(rrcd2.Fields("importoprelievi").Value * (1 - Proporzione), 2)
                                        rrcd2.Fields("importodepositi").Value = rrcd2.Fields("importodepositi").Value - Math.Round(rrcd2.Fields("importodepositi").Value * (1 - Proporzione), 2)
                                        rrcd2.Fields("importoprelievi").Value = rrcd2.Fields("importoprelievi").Value - Math.Round(rrcd2.Fields("importoprelievi").Value * (1 - Proporzione), 2)
                                        rrcd2.Update()
                                        rrcd3.Fields("Description").Value = rrcd2.Fields("Description").Value
                                        rrcd3.Fields("Ref_Nr").Value = rrcd2.Fields("Ref_Nr").Value

                                        ' The copy starts with no euro amounts, and Darerendiconto
                                        ' and AvereRendiconto follow them at zero.
                                        rrcd3.Fields("eurodepositi").Value = 0
                                        rrcd3.Fields("europrelievi").Value = 0
                                        rrcd3.Fields("Darerendiconto").Value = rrcd3.Fields("eurodepositi").Value
                                        rrcd3.Fields("AvereRendiconto").Value = rrcd3.Fields("europrelievi").Value


                                        rrcd3.Fields("idprogetto").Value = rrcd2.Fields("idprogetto").Value

                                        rrcd3.Fields("DataReport").Value = rrcd2.Fields("DataReport").Value
                                        rrcd3.Fields("Spunta").Value = rrcd2.Fields("Spunta").Value
                                        rrcd3.Fields("Correzione").Value = rrcd2.Fields("Correzione").Value
                                        rrcd3.Fields("definito").Value = rrcd2.Fields("definito").Value
                                        rrcd3.Fields("idsede").Value = rrcd2.Fields("idsede").Value
                                        rrcd3.Fields("idprogettoadmin").Value = rrcd2.Fields("idprogettoadmin").Value
                                        rrcd3.Fields("ComodoAutoNumberSede").Value = rrcd2.Fields("ComodoAutoNumberSede").Value
                                        rrcd3.Fields("idsedelocale").Value = rrcd2.Fields("idsedelocale").Value
                                        rrcd3.Fields("idprogettorendiconto").Value = rrcd2.Fields("idprogettorendiconto").Value
                                        rrcd3.Fields("IdGruppo").Value = rrcd2.Fields("IdGruppo").Value
                                        rrcd3.Fields("SezIva").Value = rrcd2.Fields("SezIva").Value
                                        rrcd3.Fields("tipoiva").Value = rrcd2.Fields("tipoiva").Value
                                        rrcd3.Fields("NumeroFattura").Value = rrcd2.Fields("NumeroFattura").Value
                                        rrcd3.Fields("NumerofatturaAcquisto").Value = rrcd2.Fields("NumerofatturaAcquisto").Value
                                        rrcd3.Fields("DataFattura").Value = rrcd2.Fields("DataFattura").Value
                                        rrcd3.Fields("TraIva").Value = rrcd2.Fields("TraIva").Value
                                        rrcd3.Fields("Aliquota").Value = rrcd2.Fields("Aliquota").Value
                                        rrcd3.Fields("QuotaDeduzione").Value = rrcd2.Fields("QuotaDeduzione").Value
                                        rrcd3.Fields("TassoCambio").Value = rrcd2.Fields("TassoCambio").Value
                                        rrcd3.Fields("idsedecompetenza").Value = rrcd2.Fields("idsedecompetenza").Value
                                        rrcd3.Fields("idsedeamm").Value = rrcd2.Fields("idsedeamm").Value
                                        rrcd3.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value
                                        rrcd3.Fields("Badge").Value = rrcd2.Fields("Badge").Value
                                        rrcd3.Fields("IDImpegnoDettaglio").Value = rrcd2.Fields("IDImpegnoDettaglio").Value
                                        rrcd3.Fields("idorigine").Value = rrcd2.Fields("idorigine").Value
                                        rrcd3.Fields("DContab").Value = rrcd2.Fields("DContab").Value
                                        rrcd3.Fields("AContab").Value = rrcd2.Fields("AContab").Value
                                        rrcd3.Fields("TassoCambio").Value = 1
                                        rrcd3.Fields("DValuta").Value = rrcd2.Fields("DValuta").Value
                                        rrcd3.Fields("AValuta").Value = rrcd2.Fields("AValuta").Value
                                        rrcd3.Fields("IsoValuta").Value = "Euro"
                                        rrcd3.Update()

                                        rrcd2.MoveNext()
                                    Loop
                                    On Error GoTo L3

                                    ' The remainder becomes a new Uscite row with the original's
                                    ' IdOrigine, transaction and account. Its IdOrigineFifo is
                                    ' NumFifo, which points at the ledger copies, and its Uscite
                                    ' is the uncovered amount, 500 - 200 = 300. IsoValuta comes
                                    ' from CaricaValore on the valute table, using the IdValuta of
                                    ' the last row written to rrcd3.
                                    RcdClone.Open("uscite" & NomePc, cn, 1, 2)
                                    RcdClone.AddNew()
                                    RcdClone.Fields("data").Value = rrcd1.Fields("data").Value
                                    RcdClone.Fields("idorigine").Value = rrcd1.Fields("idorigine").Value
                                    RcdClone.Fields("idoriginefifo").Value = NumFifo
                                    RcdClone.Fields("numerotransazione").Value = rrcd1.Fields("numerotransazione").Value
                                    RcdClone.Fields("idsede").Value = rrcd1.Fields("idsede").Value
                                    RcdClone.Fields("IdValuta").Value = rrcd1.Fields("IdValuta").Value
                                    RcdClone.Fields("IsoValuta").Value = CaricaValore("valute", "descrizione", "id", rrcd3.Fields("IdValuta").Value)
                                    RcdClone.Fields("idconto").Value = rrcd1.Fields("idconto").Value
                                    RcdClone.Fields("definito").Value = rrcd1.Fields("definito").Value
                                    RcdClone.Fields("Uscite").Value = rrcd1.Fields("Uscite").Value - ImportoValuta
                                    RcdClone.Fields("usciteeuro").Value = 0
                                    RcdClone.Fields("Entrate").Value = 0
                                    RcdClone.Fields("entrateeuro").Value = 0
                                    RcdClone.Fields("Tasso").Value = 0
                                    RcdClone.Fields("TassoResiduo").Value = 0
                                    RcdClone.Fields("Residuo").Value = 0
                                    RcdClone.Fields("ResiduoEuro").Value = 0
                                    RcdClone.Fields("Description").Value = rrcd1.Fields("Description").Value
                                    ' The matching query does not test fatto. Because usciteeuro
                                    ' is 0, a later receipt of the same account and currency can
                                    ' still match this row.
                                    RcdClone.Fields("fatto").Value = True
                                    RcdClone.Update()
                                    RcdClone.Close()


                                    rrcd3.Close()
                                    rrcd2.Close()

                                    ' The original withdrawal is cut down to the covered part at
                                    ' the receipt's remaining rate, and the receipt is closed out.
                                    ' With 200 and 160 euro left, Tasso = 1.25, Uscite becomes 200
                                    ' and usciteeuro 160.
                                    rrcd1.Fields("Tasso").Value = ImportoValuta / ImportoEuro


                                    rrcd1.Fields("TassoResiduo").Value = rrcd1.Fields("Tasso").Value
                                    rrcd1.Fields("numerotransazionecassa").Value = .Fields("numerotransazione").Value
                                    rrcd1.Fields("idsedecassa").Value = .Fields("idsede").Value
                                    rrcd1.Fields("Uscite").Value = Math.Round(ImportoValuta, 2)
                                    rrcd1.Fields("usciteeuro").Value = Math.Round(ImportoEuro, 2)
                                    .Fields("Residuo").Value = 0
                                    .Fields("ResiduoEuro").Value = 0
                                    .Fields("fatto").Value = True
                                    .Update()

                                    Cn_rrcd1Update(rrcd1)

                                    ResiduoValuta = 0.0#
                                    ResiduoEuro = 0.0#
                                    ' The receipt is used up, so the remaining withdrawals wait
                                    ' for the next receipt.
                                    Exit Do


                            End Select

                            ' PP1 adds one step per withdrawal handled and goes back to P1 before
                            ' it would pass 100.
                            PP1 = PP1 + P1
                            If PP1 + P1 > 100 Then PP1 = P1

                            ' When IsLd is true for Gestione_BudgetTabUn, no bar is set. Otherwise
                            ' the first report form for which IsLd is true shows the value.
                            If IsLd("Gestione_BudgetTabUn") Then

                            ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                                Gestione_BudgetReportAndSAL.ProgressBar2.Value = PP1
                            ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                                Gestione_BudgetReportAndSALExtra.ProgressBar2.Value = PP1
                            End If
                        End If
                        rrcd1.MoveNext()
                    Loop
                End If

                If PP + P > 100 Then PP = P
                PP = PP + P

                If IsLd("Gestione_BudgetTabUn") Then
                ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
                ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                    Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
                End If
                ' Every receipt reached here is marked done, whether or not it was fully used. The
                ' open-row queries and residual updates filter on fatto = 0, so it is not taken
                ' again.
                .Fields("fatto").Value = True
                .Update()
                .MoveNext()
                ' Every path below closes rrcd1 or finds it not opened, so the next receipt can
                ' open it again.
                If rrcd1.State = 0 Then Continue Do
                If rrcd1.EOF Then
                    rrcd1.Close()
                    Continue Do
                End If

                If .EOF Then
                    rrcd1.Close()
                    Exit Do
                End If
                If Not rrcd1.Fields("IsoValuta").Value = .Fields("IsoValuta").Value Then
                    rrcd1.Close()
                    Continue Do
                End If

                If Not rrcd1.Fields("idconto").Value = .Fields("idconto").Value Then
                    rrcd1.Close()
                    Continue Do
                End If
                rrcd1.Close()
            Loop

            If Not .EOF() Then
                .Fields("fatto").Value = True
                .Update()
            End If
            .Close()
        End With

        ' After matching, residuals of every Uscite row are rebuilt. Rows whose totals are zero
        ' keep 0 instead of a computed difference.
        cn.Execute("update uscite" & NomePc & " set residuo = 0")
        cn.Execute("update uscite" & NomePc & " set residuoeuro = 0")
        cn.Execute("update uscite" & NomePc & " set residuo = uscite-entrate where not uscite =0 ")
        cn.Execute("update uscite" & NomePc & " set residuoeuro = usciteeuro-entrateeuro where not usciteeuro =0 ")


        With rrcd1
            ' Sums the euro value per IdOrigine over all Uscite rows, including split halves,
            ' which share their IdOrigine. Only positive totals are written back to the ledger.
            sql = "select "

            sql = sql & vbCrLf & " IdOrigine,"

            sql = sql & vbCrLf & " sum(usciteeuro) as europrelievi"
            sql = sql & vbCrLf & " from uscite" & NomePc

            sql = sql & vbCrLf & " group by"
            sql = sql & vbCrLf & " IdOrigine"
            sql = sql & vbCrLf & " having sum(usciteeuro) >  0 "
            On Error GoTo L3
            .Open(sql, cn, 1, 2)
            P = 0 : PP = 0 : P1 = 0 : PP1 = 0
            If .EOF = False Then
                .MoveLast()
                P = 100 / .RecordCount
                .MoveFirst()
            End If
            Do Until .EOF = True
                Dim SommaPrelievi As Double, EuroRestanti As Double, EuroRiga As Double, NumRighe As Integer
                sql = "select * from " & NomeContabilità & " where IdOrigine = " & .Fields("idorigine").Value
                sql = sql & " and importoprelievi > 0 and (SezIva =0 or SezIva is null)"
                ' Uses the same row filter as the copy step: withdrawal rows outside the SezIva
                ' sections.
                rrcd0.Open(sql, cn, 1, 2)
                ' When no ledger row matches, Stringa keeps that IdOrigine and the loops below do
                ' nothing for it.
                If rrcd0.EOF Then
                    Stringa = .Fields("idorigine").Value
                End If
                ' The euro total is shared over the withdrawal rows of this IdOrigine in
                ' proportion to their amounts; the last row takes what rounding leaves.
                SommaPrelievi = 0
                NumRighe = 0
                ' The first pass counts the rows and sums their amounts. The recordset is rewound
                ' for the second pass only when rows were counted.
                Do Until rrcd0.EOF
                    SommaPrelievi = SommaPrelievi + rrcd0.Fields("importoprelievi").Value
                    NumRighe = NumRighe + 1
                    rrcd0.MoveNext()
                Loop
                If NumRighe > 0 Then rrcd0.MoveFirst()
                EuroRestanti = .Fields("europrelievi").Value
                ' Example with 100 euro over rows of 300 and 200 (sum 500). The first row gets 100
                ' * 300 / 500 = 60, leaving 40 and 200. The last row takes the remaining 40, so
                ' the shares always add up to the total.
                Do Until rrcd0.EOF
                    NumRighe = NumRighe - 1
                    If NumRighe = 0 Then
                        EuroRiga = Math.Round(EuroRestanti, 2)
                    Else
                        EuroRiga = Math.Round(EuroRestanti * rrcd0.Fields("importoprelievi").Value / SommaPrelievi, 2)
                    End If
                    SommaPrelievi = SommaPrelievi - rrcd0.Fields("importoprelievi").Value
                    EuroRestanti = EuroRestanti - EuroRiga
                    rrcd0.Fields("europrelievi").Value = EuroRiga
                    rrcd0.Fields("AvereRendiconto").Value = EuroRiga
                    ' TassoCambio is currency per euro, rounded to 6 places: 300 / 60 = 5. It is
                    ' skipped when the row's euro share is zero.
                    If EuroRiga <> 0 Then rrcd0.Fields("TassoCambio").Value = Math.Round(rrcd0.Fields("importoprelievi").Value / EuroRiga, 6)
                    rrcd0.Update()
                    rrcd0.MoveNext()
                Loop
                rrcd0.Close()
                If PP + P > 100 Then PP = P
                PP = PP + P
                If IsLd("Gestione_BudgetTabUn") Then

                ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
                ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                    Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP

                End If
                .MoveNext()
            Loop
            .Close()
        End With



        Exit Sub
' Any error shows its text, closes the recordsets still open and leaves the sub. Work already
' executed stays written.
L3:     MsgBox(Err.Description)
        ChiudiRecordset(rrcd0)
        ChiudiRecordset(rrcd1)
        ChiudiRecordset(rrcd2)
        ChiudiRecordset(rrcd3)
        ChiudiRecordset(RcdClone)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Takes the recordset late-bound and ignores its own errors, so it can be called for each
    ''' recordset regardless of its state. State 0 means already closed. A pending AddNew or edit
    ''' (EditMode not 0) is cancelled before Close, so the unfinished row is discarded rather than
    ''' written.
    ''' </summary>
    Private Sub ChiudiRecordset(ByVal R As Object)
        On Error Resume Next
        If R.State = 0 Then Exit Sub
        If R.EditMode <> 0 Then R.CancelUpdate()
        R.Close()
    End Sub


End Module
