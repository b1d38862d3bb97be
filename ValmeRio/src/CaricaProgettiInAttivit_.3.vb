' Builds a next-year cost forecast for project 10000001 from the ledger postings of the year
' passed in. The view TotaliMensiliOng is rebuilt three times with different filters on the
' transaction's counterpart contact. After each rebuild, every grouped total becomes one yearly
' row in ProgettiDettaglioAttività, priced per month. Budget columns are then zeroed for report
' periods falling in the new year, the detail rows are summed into Previsionale, and due dates are
' set. The work relies on shared module-level state (sql, cn, rrcd1, rrcd5, Id_Progetto,
' DataPagamento), and each step depends on the rows written by the steps before it.
Imports ADODB

Partial Module CaricaProgettiInAttività
    ''' <summary>
    ''' Anno is the year whose actual postings are read, and every row written is dated Anno + 1;
    ''' Anno is passed ByRef but never reassigned here.
    ''' </summary>
    Public Sub CaricaPrevisionaleDaBilancioBis(ByRef Anno As Integer)

        ' The handler shows the error text and resumes at the next statement, so a failing step is
        ' reported and the rest still runs. For example, if the view does not exist yet, the first
        ' drop fails, a message box appears, and the create still runs.
        On Error GoTo PrevisionaleDaBilancioBisErr

        ' Id_Progetto is used later to filter the Previsionale insert (HAVING) and the due-date
        ' pass, so it must be set before both.
        Id_Progetto = 10000001

        sql = "drop view TotaliMensiliOng"
        EseguiSqlComm(sql)
        ' The first view sums net movements, deposits minus withdrawals, both in the original
        ' currency (SpesoValuta) and in euro (Speso). Totals are grouped per project, currency,
        ' account, seat of competence, year, account name and account group.
        sql = " CREATE VIEW [TotaliMensiliOng] AS ("
        sql = sql & vbCrLf & " SELECT  "
        sql = sql & vbCrLf & " SUM(ImportoDepositi - ImportoPrelievi) AS SpesoValuta,"
        sql = sql & vbCrLf & " SUM(EuroDepositi - EuroPrelievi) AS Speso,"
        sql = sql & vbCrLf & " partitadoppia.idprogetto , "
        sql = sql & vbCrLf & " partitadoppia.idValuta , "
        sql = sql & vbCrLf & " valute.descrizione , "
        sql = sql & vbCrLf & " partitadoppia.idconto , "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " Year(DataTransazione) as Anno, "
        sql = sql & vbCrLf & " conti.nomeconto,"
        sql = sql & vbCrLf & " conti.idgruppi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppia "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " conti ON partitadoppia.IDConto = conti.IdConto"
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " valute ON partitadoppia.IDValuta = valute.Id"
        sql = sql & vbCrLf & " where "
        ' Only accounts in groups starting with 'B.' or 'C.17', in mastro 4 and belonging to
        ' project 10000001 are totalled.
        sql = sql & vbCrLf & " (conti.idgruppi like 'B.%'  "
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " conti.idgruppi like 'C.17%') and "
        ' Anno is concatenated as a number, so Anno = 2023 yields "Year(DataTransazione) = 2023".
        sql = sql & vbCrLf & " Year(DataTransazione) = " & Anno
        sql = sql & vbCrLf & " And (conti.IdMastro = 4)"
        sql = sql & vbCrLf & " And (conti.Idprogetto = 10000001)"
        ' Drops every posting whose transaction (same numerotransazione and idsede) also touches
        ' the transitory account. F_UsaCaEconomico decides whether the economic variant of that
        ' account is used.
        sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql & vbCrLf & " and b.idsede = partitadoppia.idsede "
        If F_UsaCaEconomico() Then
            sql = sql & vbCrLf & " and b.idconto = " & F_IdContoTransitorioE()
        Else
            sql = sql & vbCrLf & " and b.idconto = " & F_IdContoTransitorio()
        End If
        sql = sql & vbCrLf & ")"

        ' Drops transactions that touch the opening or closing accounts. The two surplus accounts
        ' are added to the OR list only when their functions return a non-null value, so the list
        ' has three to five terms.
        sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql & vbCrLf & " and b.idsede = partitadoppia.idsede "
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        If Not IsNt(F_ContoAvanzoEsercizioE()) Then
            sql = sql & vbCrLf & " or b.idconto = " & F_ContoAvanzoEsercizioE()
        End If
        If Not IsNt(F_ContoAvanzoEsercizioP()) Then
            sql = sql & vbCrLf & " or b.idconto = " & F_ContoAvanzoEsercizioP()
        End If
        sql = sql & vbCrLf & "))"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.idprogetto , "
        sql = sql & vbCrLf & " partitadoppia.idValuta , "
        sql = sql & vbCrLf & " valute.descrizione , "
        sql = sql & vbCrLf & " partitadoppia.idconto , "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " Year(DataTransazione), "
        sql = sql & vbCrLf & " conti.nomeconto,"
        sql = sql & vbCrLf & " conti.idgruppi"
        sql = sql & vbCrLf & ")"
        EseguiSqlComm(sql)

        sql = "select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " from  TotaliMensiliOng"
        ' When the view has rows, MoveLast then MoveFirst walks the keyset and leaves the cursor
        ' on the first row. Passi is assigned only when the view is empty.
        rrcd5.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd5.EOF Then
            Passo_attuale = 0
            rrcd5.MoveLast()
            rrcd5.MoveFirst()
        Else
            Passo_attuale = 0
            Passi = 5000
        End If
        ' Existing detail and forecast rows for Anno + 1 are removed first, so a rerun does not
        ' stack duplicates. With Anno = 2023, rows whose StartDate falls in 2024 are deleted. This
        ' must precede all three append loops and the insert.
        sql = "delete from ProgettiDettaglioAttività where idproposta = 10000001 and year(StartDate) = " & Anno + 1
        EseguiSqlComm(sql)
        sql = "delete from Previsionale where idprogetto = 10000001 and year(StartDate) = " & Anno + 1
        EseguiSqlComm(sql)
        TblOutput = "ProgettiDettaglioAttività "
        ' The table is opened by name only so that AddNew can append to it.
        rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' m holds Anno + 1 as a Double. It is rounded back for DateSerial and compared with
        ' report-period years further down.
        Dim m As Double = Anno + 1
        Dim EndDate As Date
        Dim Contatore As Double
        Dim StartDate As Date
        Dim PrezzoBudget As Double
        ' Each view row yields one detail row covering the whole year: Inizio 1, Durata 12, 1
        ' January to 31 December of Anno + 1, with unit "Mese".
        While Not rrcd5.EOF
            Contatore = 0
            StartDate = DateSerial(Math.Round(m), 1, 1)
            EndDate = DateSerial(Year(StartDate), 12, 31)
            rrcd1.AddNew()
            rrcd1.Fields("idProposta").Value = 10000001
            rrcd1.Fields("Inizio").Value = 1
            rrcd1.Fields("Durata").Value = 12
            rrcd1.Fields("StartDate").Value = StartDate
            rrcd1.Fields("EndDate").Value = EndDate
            rrcd1.Fields("QuantitaBudget").Value = 0
            rrcd1.Fields("QuantitaALavoro").Value = 0
            rrcd1.Fields("PrezzoALavoro").Value = 0
            rrcd1.Fields("PrezzoBudget").Value = 0
            ' Currency ids above 1001 are priced from the original-currency total. The rate comes
            ' from F_CambioMaxDataInforEuro and falls back to 1 when that returns null. Otherwise
            ' the euro total is used with rate 1. Either way the yearly amount is divided by 12
            ' and rounded to cents: 1200 gives 100.00, and 1000 gives 83.33.
            If rrcd5.Fields("IdValuta").Value > 1001 Then
                PrezzoBudget = Math.Round(rrcd5.Fields("SpesoValuta").Value / 12, 2)
                ' The rate function is called twice with the same arguments, once for the null
                ' test and once to store the value.
                If Not IsNt(F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno + 1, rrcd5.Fields("descrizione").Value)) Then
                    rrcd1.Fields("Tasso").Value = F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno + 1, rrcd5.Fields("descrizione").Value)
                Else
                    rrcd1.Fields("Tasso").Value = 1
                End If
            Else
                rrcd1.Fields("Tasso").Value = 1
                PrezzoBudget = Math.Round(rrcd5.Fields("Speso").Value / 12, 2)
            End If
            ' Like with the * wildcard matches groups beginning "B.09". Those amounts go to the
            ' work columns (QuantitaALavoro/PrezzoALavoro) and the budget pair is zeroed. Every
            ' other group, C.17 included, goes to the budget pair. Because Previsionale later sums
            ' PrezzoBudget only, B.09 rows add nothing to its budget.
            If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                rrcd1.Fields("QuantitaALavoro").Value = 1
                rrcd1.Fields("PrezzoALavoro").Value = Math.Round(PrezzoBudget, 2)
                rrcd1.Fields("QuantitaBudget").Value = 0
                rrcd1.Fields("PrezzoBudget").Value = 0
            Else
                rrcd1.Fields("QuantitaALavoro").Value = 0
                rrcd1.Fields("PrezzoALavoro").Value = 0
                rrcd1.Fields("QuantitaBudget").Value = 1
                rrcd1.Fields("PrezzoBudget").Value = Math.Round(PrezzoBudget, 2)
            End If
            rrcd1.Fields("IdValuta").Value = rrcd5.Fields("IdValuta").Value
            rrcd1.Fields("DescrizioneAttività").Value = "Oneri di struttura"
            rrcd1.Fields("idRisorsa").Value = 4
            rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value
            rrcd1.Fields("UMisura").Value = "Mese"
            ' In the first two passes the seat of competence is copied from the view row.
            rrcd1.Fields("idsedecompetenza").Value = rrcd5.Fields("idsedecompetenza").Value
            rrcd1.Fields("IDPagamento").Value = 1
            rrcd1.Update()
            rrcd5.MoveNext()
        End While
        rrcd1.Close()
        rrcd5.Close()
        ' The second view adds a condition that the transaction must contain a posting with a
        ' contact (Idcontatto > 0). That contact must either have tipoanagrafica 7, or an idstato
        ' above 1, or an idsede above 1. The other exclusions are the same as in the first pass.
        sql = "drop view TotaliMensiliOng"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [TotaliMensiliOng] AS ("
        ' TOP 100 PERCENT is what lets SQL Server accept the ORDER BY placed inside the view
        ' definition.
        sql = sql & vbCrLf & " SELECT top 100 percent "
        sql = sql & vbCrLf & " SUM(ImportoDepositi - ImportoPrelievi) AS SpesoValuta,"
        sql = sql & vbCrLf & " SUM(EuroDepositi - EuroPrelievi) AS Speso,"
        sql = sql & vbCrLf & " partitadoppia.idprogetto , "
        sql = sql & vbCrLf & " partitadoppia.idValuta , "
        sql = sql & vbCrLf & " valute.descrizione , "
        sql = sql & vbCrLf & " partitadoppia.idconto , "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " Year(DataTransazione) as Anno, "
        sql = sql & vbCrLf & " conti.nomeconto,"
        sql = sql & vbCrLf & " conti.idgruppi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppia "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " conti ON partitadoppia.IDConto = conti.IdConto"
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " valute ON partitadoppia.IDValuta = valute.Id"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (conti.idgruppi like 'B.%'  "
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " conti.idgruppi like 'C.17%') "
        sql = sql & vbCrLf & " and Year(DataTransazione) = " & Anno
        sql = sql & vbCrLf & " And (conti.IdMastro = 4)"
        sql = sql & vbCrLf & " And (conti.Idprogetto = 10000001)"
        sql = sql & vbCrLf & " and  exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & " inner join contatti on  b.idcontatto= contatti.idcontatto"
        sql = sql & vbCrLf & " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql & vbCrLf & " and b.idsede = partitadoppia.idsede "
        sql = sql & vbCrLf & " And ((contatti.idtipoanagrafica =7 ) or (contatti.idstato> 1) or (contatti.idsede> 1))"
        sql = sql & vbCrLf & " And b.Idcontatto > 0 )"
        sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql & vbCrLf & " and b.idsede = partitadoppia.idsede "
        If F_UsaCaEconomico() Then
            sql = sql & vbCrLf & " and b.idconto = " & F_IdContoTransitorioE()
        Else
            sql = sql & vbCrLf & " and b.idconto = " & F_IdContoTransitorio()
        End If
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql & vbCrLf & " and b.idsede = partitadoppia.idsede "
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        If Not IsNt(F_ContoAvanzoEsercizioE()) Then
            sql = sql & vbCrLf & " or b.idconto = " & F_ContoAvanzoEsercizioE()
        End If
        If Not IsNt(F_ContoAvanzoEsercizioP()) Then
            sql = sql & vbCrLf & " or b.idconto = " & F_ContoAvanzoEsercizioP()
        End If
        sql = sql & vbCrLf & "))"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.idprogetto , "
        sql = sql & vbCrLf & " partitadoppia.idValuta , "
        sql = sql & vbCrLf & " valute.descrizione , "
        sql = sql & vbCrLf & " partitadoppia.idconto , "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " Year(DataTransazione), "
        sql = sql & vbCrLf & " conti.nomeconto,"
        sql = sql & vbCrLf & " conti.idgruppi"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDConto"
        sql = sql & vbCrLf & ")"
        EseguiSqlComm(sql)
        sql = "select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " from  TotaliMensiliOng"
        rrcd5.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Same positioning as before. An empty view here sets Passi to 1 instead of 5000.
        If Not rrcd5.EOF Then
            Passo_attuale = 0
            rrcd5.MoveLast()
            rrcd5.MoveFirst()
        Else
            Passo_attuale = rrcd5.AbsolutePosition
            Passi = 1
        End If
        TblOutput = "ProgettiDettaglioAttività "
        rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The loop matches the first pass. The only difference is that PrezzoBudget, already
        ' rounded to cents, is stored without a second Math.Round.
        While Not rrcd5.EOF
            Contatore = 0
            StartDate = DateSerial(Math.Round(m), 1, 1)
            EndDate = DateSerial(Year(StartDate), 12, 31)
            rrcd1.AddNew()
            rrcd1.Fields("idProposta").Value = 10000001
            rrcd1.Fields("Inizio").Value = 1
            rrcd1.Fields("Durata").Value = 12
            rrcd1.Fields("StartDate").Value = StartDate
            rrcd1.Fields("EndDate").Value = EndDate
            rrcd1.Fields("QuantitaBudget").Value = 0
            rrcd1.Fields("QuantitaALavoro").Value = 0
            rrcd1.Fields("PrezzoALavoro").Value = 0
            rrcd1.Fields("PrezzoBudget").Value = 0
            If rrcd5.Fields("IdValuta").Value > 1001 Then
                PrezzoBudget = Math.Round(rrcd5.Fields("SpesoValuta").Value / 12, 2)
                If Not IsNt(F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno + 1, rrcd5.Fields("descrizione").Value)) Then
                    rrcd1.Fields("Tasso").Value = F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno + 1, rrcd5.Fields("descrizione").Value)
                Else
                    rrcd1.Fields("Tasso").Value = 1
                End If
            Else
                rrcd1.Fields("Tasso").Value = 1
                PrezzoBudget = Math.Round(rrcd5.Fields("Speso").Value / 12, 2)
            End If
            If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                rrcd1.Fields("QuantitaALavoro").Value = 1
                rrcd1.Fields("PrezzoALavoro").Value = PrezzoBudget
                rrcd1.Fields("QuantitaBudget").Value = 0
                rrcd1.Fields("PrezzoBudget").Value = 0
            Else
                rrcd1.Fields("QuantitaALavoro").Value = 0
                rrcd1.Fields("PrezzoALavoro").Value = 0
                rrcd1.Fields("QuantitaBudget").Value = 1
                rrcd1.Fields("PrezzoBudget").Value = PrezzoBudget
            End If
            rrcd1.Fields("IdValuta").Value = rrcd5.Fields("IdValuta").Value
            rrcd1.Fields("DescrizioneAttività").Value = "Oneri di struttura"
            rrcd1.Fields("idRisorsa").Value = 4
            rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value
            rrcd1.Fields("UMisura").Value = "Mese"
            rrcd1.Fields("idsedecompetenza").Value = rrcd5.Fields("idsedecompetenza").Value
            rrcd1.Fields("IDPagamento").Value = 1
            rrcd1.Update()
            rrcd5.MoveNext()
        End While
        rrcd1.Close()
        rrcd5.Close()
        ' The third view keeps only transactions whose contact is not type 7, has idstato 1 and
        ' has idsede 1. It drops IDsedecompetenza from both the select and the grouping, so totals
        ' for the same account and currency merge across seats.
        sql = "drop view TotaliMensiliOng"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [TotaliMensiliOng] AS ("
        sql = sql & vbCrLf & " SELECT top 100 percent "
        sql = sql & vbCrLf & " SUM(ImportoDepositi - ImportoPrelievi) AS SpesoValuta,"
        sql = sql & vbCrLf & " SUM(EuroDepositi - EuroPrelievi) AS Speso,"
        sql = sql & vbCrLf & " partitadoppia.idprogetto , "
        sql = sql & vbCrLf & " partitadoppia.idValuta , "
        sql = sql & vbCrLf & " valute.descrizione , "
        sql = sql & vbCrLf & " partitadoppia.idconto , "
        sql = sql & vbCrLf & " Year(DataTransazione) as Anno, "
        sql = sql & vbCrLf & " conti.nomeconto,"
        sql = sql & vbCrLf & " conti.idgruppi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppia "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " conti ON partitadoppia.IDConto = conti.IdConto"
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " valute ON partitadoppia.IDValuta = valute.Id"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (conti.idgruppi like 'B.%'  "
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " conti.idgruppi like 'C.17%') "
        sql = sql & vbCrLf & " and Year(DataTransazione) = " & Anno
        sql = sql & vbCrLf & " And (conti.IdMastro = 4)"
        sql = sql & vbCrLf & " And (conti.Idprogetto = 10000001)"
        sql = sql & vbCrLf & " and  exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & " inner join contatti on  b.idcontatto= contatti.idcontatto"
        sql = sql & vbCrLf & " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql & vbCrLf & " and b.idsede = partitadoppia.idsede "
        sql = sql & vbCrLf & " And (not contatti.idtipoanagrafica =7 ) and (contatti.idstato= 1) and (contatti.idsede= 1)"
        sql = sql & vbCrLf & " And b.Idcontatto > 0 )"
        sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql & vbCrLf & " and b.idsede = partitadoppia.idsede "
        If F_UsaCaEconomico() Then
            sql = sql & vbCrLf & " and b.idconto = " & F_IdContoTransitorioE()
        Else
            sql = sql & vbCrLf & " and b.idconto = " & F_IdContoTransitorio()
        End If
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql & vbCrLf & " and b.idsede = partitadoppia.idsede "
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        If Not IsNt(F_ContoAvanzoEsercizioE()) Then
            sql = sql & vbCrLf & " or b.idconto = " & F_ContoAvanzoEsercizioE()
        End If
        If Not IsNt(F_ContoAvanzoEsercizioP()) Then
            sql = sql & vbCrLf & " or b.idconto = " & F_ContoAvanzoEsercizioP()
        End If
        sql = sql & vbCrLf & "))"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.idprogetto , "
        sql = sql & vbCrLf & " partitadoppia.idValuta , "
        sql = sql & vbCrLf & " valute.descrizione , "
        sql = sql & vbCrLf & " partitadoppia.idconto , "
        sql = sql & vbCrLf & " Year(DataTransazione), "
        sql = sql & vbCrLf & " conti.nomeconto,"
        sql = sql & vbCrLf & " conti.idgruppi"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " partitadoppia.IDConto"
        sql = sql & vbCrLf & ")"
        EseguiSqlComm(sql)
        sql = "select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " from  TotaliMensiliOng"
        ' Unlike the earlier passes, the recordset is looped over directly, with no positioning or
        ' Passi update.
        rrcd5.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        TblOutput = "ProgettiDettaglioAttività "
        rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd5.EOF
            StartDate = DateSerial(Math.Round(m), 1, 1)
            EndDate = DateSerial(Year(StartDate), 12, 31)
            rrcd1.AddNew()
            rrcd1.Fields("idProposta").Value = 10000001
            rrcd1.Fields("Inizio").Value = 1
            rrcd1.Fields("Durata").Value = 12
            rrcd1.Fields("StartDate").Value = StartDate
            rrcd1.Fields("EndDate").Value = EndDate
            rrcd1.Fields("QuantitaBudget").Value = 0
            rrcd1.Fields("QuantitaALavoro").Value = 0
            rrcd1.Fields("PrezzoALavoro").Value = 0
            rrcd1.Fields("PrezzoBudget").Value = 0
            If rrcd5.Fields("IdValuta").Value > 1001 Then
                PrezzoBudget = Math.Round(rrcd5.Fields("SpesoValuta").Value / 12, 2)
                If Not IsNt(F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno + 1, rrcd5.Fields("descrizione").Value)) Then
                    rrcd1.Fields("Tasso").Value = F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno + 1, rrcd5.Fields("descrizione").Value)
                Else
                    rrcd1.Fields("Tasso").Value = 1
                End If
            Else
                rrcd1.Fields("Tasso").Value = 1
                PrezzoBudget = Math.Round(rrcd5.Fields("Speso").Value / 12, 2)
            End If
            If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                rrcd1.Fields("QuantitaALavoro").Value = 1
                rrcd1.Fields("PrezzoALavoro").Value = PrezzoBudget
                rrcd1.Fields("QuantitaBudget").Value = 0
                rrcd1.Fields("PrezzoBudget").Value = 0
            Else
                rrcd1.Fields("QuantitaALavoro").Value = 0
                rrcd1.Fields("PrezzoALavoro").Value = 0
                rrcd1.Fields("QuantitaBudget").Value = 1
                rrcd1.Fields("PrezzoBudget").Value = PrezzoBudget
            End If
            rrcd1.Fields("IdValuta").Value = rrcd5.Fields("IdValuta").Value
            rrcd1.Fields("DescrizioneAttività").Value = "Oneri di struttura"
            rrcd1.Fields("idRisorsa").Value = 4
            rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value
            rrcd1.Fields("UMisura").Value = "Mese"
            ' The third view has no seat-of-competence column, so these rows are assigned seat 1.
            rrcd1.Fields("idsedecompetenza").Value = 1
            rrcd1.Fields("IDPagamento").Value = 1
            rrcd1.Update()
            rrcd5.MoveNext()
        End While
        rrcd1.Close()
        rrcd5.Close()
        ' DateInizio is indexed by the period number 1 to 12, and slot 0 is not read. Periods
        ' missing from datereport keep the default date in year 1, so they never match m below.
        Dim DateInizio(12) As Date
        rrcd1.Open("select * from datereport where id = 10000001 and kindofreport like 'report'order by periodo", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd1.EOF
            ' A periodo above 12 raises an index error here. The handler reports it and the loop
            ' moves on to the next row.
            DateInizio(rrcd1.Fields("periodo").Value) = rrcd1.Fields("iddata").Value
            rrcd1.MoveNext()
        End While
        rrcd1.Close()
        ' For every report period that starts in Anno + 1, the matching column of the project's
        ' budget table (named by F_TabBudget) is set to 0. Odd periods map to budget_1_k and even
        ' ones to budget_2_k, with k = (i + 1) \ 2. For example, i = 7 gives budget_1_4 and i = 10
        ' gives budget_2_5.
        For i = 1 To 12
            Select Case Year(DateInizio(i))
                Case m
                    sql = "update "
                    sql = sql & F_TabBudget(10000001) & " set "
                    If i = 1 Then
                        sql = sql & vbCrLf & " budget_1_1 = 0"
                    ElseIf i = 2 Then
                        sql = sql & vbCrLf & " budget_2_1 = 0"
                    ElseIf i = 3 Then
                        sql = sql & vbCrLf & " budget_1_2 = 0"
                    ElseIf i = 4 Then
                        sql = sql & vbCrLf & " budget_2_2 = 0"
                    ElseIf i = 5 Then
                        sql = sql & vbCrLf & " budget_1_3 = 0"
                    ElseIf i = 6 Then
                        sql = sql & vbCrLf & " budget_2_3 = 0"
                    ElseIf i = 7 Then
                        sql = sql & vbCrLf & " budget_1_4 = 0"
                    ElseIf i = 8 Then
                        sql = sql & vbCrLf & " budget_2_4 = 0"
                    ElseIf i = 9 Then
                        sql = sql & vbCrLf & " budget_1_5 = 0"
                    ElseIf i = 10 Then
                        sql = sql & vbCrLf & " budget_2_5 = 0"
                    ElseIf i = 11 Then
                        sql = sql & vbCrLf & " budget_1_6 = 0"
                    ElseIf i = 12 Then
                        sql = sql & vbCrLf & " budget_2_6 = 0"
                    End If
                    EseguiSqlComm(sql)
            End Select
        Next


        ' Sums all detail rows dated Anno + 1 into Previsionale, one row per proposal, dates,
        ' payment, resource, currency, rate, project seat and seat of competence. Budget is
        ' SUM(PrezzoBudget), and BudgetEuro divides each price by its rate first, so 100 at rate
        ' 1.25 gives 80. Rows from the three passes that share these keys merge into a single
        ' forecast row.
        sql = "INSERT INTO "
        sql = sql & vbCrLf & " Previsionale"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " IdProgetto,"
        sql = sql & vbCrLf & " StartDate, "
        sql = sql & vbCrLf & " EndDate, "
        sql = sql & vbCrLf & " IdPagamento,"
        sql = sql & vbCrLf & " idrisorsa,"
        sql = sql & vbCrLf & " IdValuta, "
        sql = sql & vbCrLf & " tasso,"
        sql = sql & vbCrLf & " BudgetEuro,"
        sql = sql & vbCrLf & " idsedecompetenza,"
        sql = sql & vbCrLf & " idsede,"
        sql = sql & vbCrLf & " Budget"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " IdProposta,"
        sql = sql & vbCrLf & " StartDate,"
        sql = sql & vbCrLf & " EndDate,"
        sql = sql & vbCrLf & " IdPagamento,"
        sql = sql & vbCrLf & " idrisorsa, "
        sql = sql & vbCrLf & " IdValuta,"
        sql = sql & vbCrLf & " tasso, "
        sql = sql & vbCrLf & " SUM(PrezzoBudget / Tasso) AS PrezzoBudget, "
        sql = sql & vbCrLf & " idsedecompetenza, "
        sql = sql & vbCrLf & " progetti.idsede, "
        sql = sql & vbCrLf & " SUM(PrezzoBudget) As Expr1"
        sql = sql & vbCrLf & " From ProgettiDettaglioAttività"
        ' The join to progetti supplies the project's own seat (idsede), which becomes part of the
        ' grouping key.
        sql = sql & vbCrLf & " inner join progetti on progetti.id = ProgettiDettaglioAttività.IdProposta"
        sql = sql & vbCrLf & " where year(ProgettiDettaglioAttività.StartDate) = " & Anno + 1
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " IdProposta, "
        sql = sql & vbCrLf & " StartDate, "
        sql = sql & vbCrLf & " EndDate, "
        sql = sql & vbCrLf & " IdPagamento,"
        sql = sql & vbCrLf & " idrisorsa, "
        sql = sql & vbCrLf & " IdValuta, "
        sql = sql & vbCrLf & " tasso,"
        sql = sql & vbCrLf & " progetti.idsede, "
        sql = sql & vbCrLf & " idsedecompetenza"
        sql = sql & vbCrLf & " HAVING"
        ' The year filter in WHERE covers every project's detail rows. HAVING then keeps only the
        ' groups of Id_Progetto.
        sql = sql & vbCrLf & " (IdProposta = " & Id_Progetto & " )"
        On Error GoTo PrevisionaleDaBilancioBisErr
        EseguiSqlComm(sql)

        ' Every Previsionale row of the project is revisited, not only those of Anno + 1, and each
        ' receives a due date.
        sql = "select * from "
        sql = sql & vbCrLf & " Previsionale"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " IdProgetto = " & Id_Progetto
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passo_attuale = 0
        While Not rrcd1.EOF
            ' Calcola_Data_scadenza fills the shared DataPagamento array from amount, end date and
            ' payment id. Its first entry becomes DataScadenza when it is a date; otherwise the
            ' row's EndDate is used. Rows with any of the three inputs null keep their current due
            ' date, but Update is still called on them.
            If Not IsNt(rrcd1.Fields("BudgetEuro").Value) And Not IsNt(rrcd1.Fields("EndDate").Value) And Not IsNt(rrcd1.Fields("IDPagamento").Value) Then
                Calcola_Data_scadenza(rrcd1.Fields("BudgetEuro").Value, rrcd1.Fields("EndDate").Value, rrcd1.Fields("IDPagamento").Value)
                If IsDate(DataPagamento(1)) Then
                    rrcd1.Fields("DataScadenza").Value = DataPagamento(1)
                Else
                    rrcd1.Fields("DataScadenza").Value = rrcd1.Fields("EndDate").Value
                End If
            End If
            rrcd1.Update()
            rrcd1.MoveNext()
        End While
        rrcd1.Close()

        Exit Sub
' Any runtime error in the routine lands here. It shows the error text, then Resume Next continues
' at the statement after the one that failed.
PrevisionaleDaBilancioBisErr:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
