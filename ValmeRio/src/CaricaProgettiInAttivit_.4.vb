' Builds a forecast for year Anno + 1 for project 10000001 from the ledger of year Anno. Three
' times it redefines the view TotaliMensiliOng as monthly totals of accounts whose group starts
' with "B." or "C.17", each time over a different set of transactions picked by the contacts they
' carry. After each definition it reads the view and writes one ProgettiDettaglioAttività row per
' result row, dated in the same month of Anno + 1. It then zeroes the F_TabBudget columns for the
' months that datereport places in Anno + 1, sums the detail rows into Previsionale, and sets each
' Previsionale row's due date through Calcola_Data_scadenza. The steps share module-level state
' (sql, cn, rrcd1, rrcd5, Passi, Passo_attuale) and the Avvio_budget progress bars, so each
' recordset is closed before it is reopened and each view is rebuilt just before it is read.
Imports ADODB
Imports System.Data.OleDb
Partial Module CaricaProgettiInAttività

    ''' <summary>
    ''' Anno is only read: ledger rows are taken from Anno and everything written is dated Anno + 1.
    ''' Running it again for the same Anno first deletes that year's detail and Previsionale rows
    ''' for the proposal, so only the third step's results are left in place.
    ''' </summary>
    Public Sub CaricaPrevisionaleDaBilancio(ByRef Anno As Integer)
        ' The handler shows the error text and resumes at the next statement, so a failing
        ' statement is skipped and the whole procedure still runs to the end.
        On Error GoTo Trappola1
        Dim DataInizioMese As Date
        Dim DataFineMese As Date
        Dim importo_da_trattare As Double
        Dim passoiniziale As Double
        Dim i As Integer
        Dim aa As Double
        ' Id_Progetto is shared state; it is read again by the HAVING clause of the Previsionale
        ' insert and by the final Previsionale query.
        Id_Progetto = 10000001
        ' On the first run the view does not exist yet, so this drop raises an error; the handler
        ' only shows a message and goes on to the CREATE.
        sql = "drop view TotaliMensiliOng"
        EseguiSqlComm(sql)
        ' SpesoValuta totals amounts in the transaction's own currency and Speso the euro amounts,
        ' both as deposits minus withdrawals. The result has one row per project, currency,
        ' account, sede of competence and month of Anno.
        sql = " CREATE VIEW [TotaliMensiliOng] AS ("
        sql = sql + vbCrLf + " SELECT top 100 percent "
        sql = sql + vbCrLf + " SUM(ImportoDepositi - ImportoPrelievi) AS SpesoValuta,"
        sql = sql + vbCrLf + " SUM(EuroDepositi - EuroPrelievi) AS Speso,"
        sql = sql + vbCrLf + " partitadoppia.idprogetto , "
        sql = sql + vbCrLf + " partitadoppia.idValuta , "
        sql = sql + vbCrLf + " valute.descrizione , "
        sql = sql + vbCrLf + " partitadoppia.idconto , "
        sql = sql + vbCrLf + " partitadoppia.IDsedecompetenza, "
        sql = sql + vbCrLf + " Year(DataTransazione) as Anno, "
        sql = sql + vbCrLf + " Month(DataTransazione) as Mese, "
        sql = sql + vbCrLf + " conti.nomeconto,"
        sql = sql + vbCrLf + " conti.idgruppi"
        sql = sql + vbCrLf + " FROM "
        sql = sql + vbCrLf + " partitadoppia "
        sql = sql + vbCrLf + " INNER JOIN"
        sql = sql + vbCrLf + " conti ON partitadoppia.IDConto = conti.IdConto"
        sql = sql + vbCrLf + " INNER JOIN"
        sql = sql + vbCrLf + " valute ON partitadoppia.IDValuta = valute.Id"
        sql = sql + vbCrLf + " where "
        ' Only accounts whose group starts with "B." or "C.17" are counted, and only in ledger 4
        ' and on project 10000001's chart of accounts.
        sql = sql + vbCrLf + " (conti.idgruppi like 'B.%'  "
        sql = sql + vbCrLf + " or "
        sql = sql + vbCrLf + " conti.idgruppi like 'C.17%') "
        sql = sql + vbCrLf + " and Year(DataTransazione) = " & Anno
        sql = sql + vbCrLf + " And (conti.IdMastro = 4)"
        sql = sql + vbCrLf + " And (conti.Idprogetto = 10000001)"
        ' Transactions that the second or third definition counts are left to them.
        sql = sql + vbCrLf + " and not exists (select numerotransazione from partitadoppia b"
        sql = sql + vbCrLf + " inner join contatti on  b.idcontatto= contatti.idcontatto"
        ' The subquery is matched to the outer row by transaction number and sede, so a whole
        ' transaction is judged by any of its rows, not only by the row being summed.
        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        sql = sql + vbCrLf + " And (((contatti.idtipoanagrafica =7 ) or (contatti.idstato> 1) or (contatti.idsede> 1))"
        sql = sql + vbCrLf + " or ((not contatti.idtipoanagrafica =7 ) and (contatti.idstato= 1) and (contatti.idsede= 1)))"
        sql = sql + vbCrLf + " And b.Idcontatto > 0 )"
        ' Transactions that touch the transitory account are left out; F_UsaCaEconomico picks
        ' which of the two transitory accounts is checked.
        sql = sql + vbCrLf + " and not exists (select numerotransazione from partitadoppia b"
        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        If F_UsaCaEconomico() Then
            sql = sql + vbCrLf + " and b.idconto = " & F_IdContoTransitorioE()
        Else
            sql = sql + vbCrLf + " and b.idconto = " & F_IdContoTransitorio()
        End If
        sql = sql + vbCrLf + ")"
        ' Transactions that touch the opening, closing or year-result accounts are left out, so
        ' year-end entries do not count as spending.
        sql = sql + vbCrLf + " and not exists (select numerotransazione from partitadoppia b"
        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        sql = sql + vbCrLf + " and ("
        sql = sql + vbCrLf + " b.idconto = " & Id_contoApertura
        sql = sql + vbCrLf + " or b.idconto = " & Id_contoChiusuraE
        sql = sql + vbCrLf + " or b.idconto = " & Id_contoChiusuraP
        sql = sql + vbCrLf + " or b.idconto = " & F_ContoAvanzoEsercizioE()
        sql = sql + vbCrLf + " or b.idconto = " & F_ContoAvanzoEsercizioP()
        sql = sql + vbCrLf + "))"
        ' The GROUP BY must list every non-summed column of the SELECT; leaving one out would make
        ' CREATE VIEW fail.
        sql = sql + vbCrLf + " GROUP BY "
        sql = sql + vbCrLf + " partitadoppia.idprogetto , "
        sql = sql + vbCrLf + " partitadoppia.idValuta , "
        sql = sql + vbCrLf + " valute.descrizione , "
        sql = sql + vbCrLf + " partitadoppia.idconto , "
        sql = sql + vbCrLf + " partitadoppia.IDsedecompetenza, "
        sql = sql + vbCrLf + " Year(DataTransazione), "
        sql = sql + vbCrLf + " Month(DataTransazione), "
        sql = sql + vbCrLf + " conti.nomeconto,"
        sql = sql + vbCrLf + " conti.idgruppi"
        sql = sql + vbCrLf + " ORDER BY "
        sql = sql + vbCrLf + " partitadoppia.IDsedecompetenza, "
        sql = sql + vbCrLf + " partitadoppia.IDConto"
        sql = sql + vbCrLf + ")"
        EseguiSqlComm(sql)
        sql = "drop view RiepilogoMensiliOng"
        EseguiSqlComm(sql)
        ' RiepilogoMensiliOng averages the monthly euro totals per account, sede of competence and
        ' year, and keeps the number of month rows and the first and last month. It reads
        ' TotaliMensiliOng, so it must be created after that view.
        sql = " CREATE VIEW [RiepilogoMensiliOng] AS "
        sql = sql + vbCrLf + " SELECT"
        sql = sql + vbCrLf + " TOP 100 PERCENT "
        sql = sql + vbCrLf + " AVG(Speso) AS Media, "
        sql = sql + vbCrLf + " idconto, "
        sql = sql + vbCrLf + " idSEDECOMPETENZA, "
        sql = sql + vbCrLf + " Anno, "
        ' COUNT(Mese) counts rows of TotaliMensiliOng, so a month that has totals in two
        ' currencies for the same account counts twice.
        sql = sql + vbCrLf + " COUNT(Mese) AS mesi, "
        sql = sql + vbCrLf + " nomeconto, MAX(Mese) AS MaxMese,"
        sql = sql + vbCrLf + " MIN(Mese) As MinMese"
        sql = sql + vbCrLf + " From "
        sql = sql + vbCrLf + " TotaliMensiliOng"
        sql = sql + vbCrLf + " GROUP BY "
        sql = sql + vbCrLf + " idconto, "
        sql = sql + vbCrLf + " idSEDECOMPETENZA, "
        sql = sql + vbCrLf + " Anno, "
        sql = sql + vbCrLf + " nomeconto"
        sql = sql + vbCrLf + " ORDER BY "
        sql = sql + vbCrLf + " COUNT(Mese) DESC"
        EseguiSqlComm(sql)
        sql = "select "
        sql = sql + vbCrLf + " *"
        sql = sql + vbCrLf + " from  TotaliMensiliOng"
        Avvio_budget.ProgressBar1.Visible = True
        Avvio_budget.ProgressBar2.Visible = True
        ' A keyset cursor is opened so that MoveLast and RecordCount give the real number of rows
        ' for the progress step.
        rrcd5.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Avvio_budget.ProgressBar2.Visible = True
        ' The step is the bar maximum split over the rows. For example, with a maximum of 100 and
        ' 8 rows each row advances the bar by 12.5.
        If rrcd5.EOF = False Then
            Passo_attuale = 0
            rrcd5.MoveLast()
            Passi = Avvio_budget.ProgressBar1.Maximum / rrcd5.RecordCount
            rrcd5.MoveFirst()
        Else
            ' With no rows the loop below never runs, so these values do not move the bar.
            Passo_attuale = rrcd5.AbsolutePosition
            Passi = Avvio_budget.ProgressBar1.Maximum / (200 - rrcd5.AbsolutePosition)
        End If
        ' & binds more loosely than +, so Anno + 1 is added before concatenation. Anno = 2022
        ' gives "year(StartDate) = 2023". Deleting here lets the procedure be run again for the
        ' same year without doubling the first pass.
        sql = "delete from ProgettiDettaglioAttività where idproposta = 10000001 and year(StartDate) = " & Anno + 1
        EseguiSqlComm(sql)
        ' Previsionale is rebuilt later from the detail table, so its rows for the target year are
        ' cleared first as well.
        sql = "delete from Previsionale where idprogetto = 10000001 and year(StartDate) = " & Anno + 1
        EseguiSqlComm(sql)
        TblOutput = "ProgettiDettaglioAttività "
        ' The table is opened by name with a keyset cursor so rows can be added with AddNew and
        ' Update.
        rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' aa holds the target year and is also compared with the datereport dates further on.
        aa = Anno + 1
        Do While rrcd5.EOF = False
            importo_da_trattare = 0
            Avvio_budget.ProgressBar2.Value = 0
            passoiniziale = Avvio_budget.ProgressBar2.Maximum / 2
            ' Each total keeps its month but moves to the target year. Mese = 3 with aa = 2023
            ' gives a start of 1 March 2023.
            DataInizioMese = DateSerial(aa, rrcd5.Fields("Mese").Value, 1)
            ' Day 0 of the next month is the last day of this month. February 2024 gives
            ' DateSerial(2024, 3, 0), which is 29 February 2024, and December gives
            ' DateSerial(2024, 13, 0), which is 31 December 2024.
            DataFineMese = DateSerial(Year(DataInizioMese), Month(DataInizioMese) + 1, 0)
            rrcd1.AddNew()
            rrcd1.Fields("idProposta").Value = 10000001
            ' Inizio stores the month number and Durata is always 1, so every row covers one
            ' month.
            rrcd1.Fields("Inizio").Value = rrcd5.Fields("Mese").Value
            rrcd1.Fields("Durata").Value = 1
            rrcd1.Fields("StartDate").Value = DataInizioMese
            rrcd1.Fields("EndDate").Value = DataFineMese
            ' The four quantity and price fields start at zero; the B.09 test below then fills one
            ' pair.
            rrcd1.Fields("QuantitaBudget").Value = 0
            rrcd1.Fields("QuantitaALavoro").Value = 0
            rrcd1.Fields("PrezzoALavoro").Value = 0
            rrcd1.Fields("PrezzoBudget").Value = 0
            ' Currencies with an id above 1001 keep the amount in their own currency together with
            ' a rate. Every other currency uses the euro total with a rate of 1.
            If rrcd5.Fields("IdValuta").Value > 1001 Then
                importo_da_trattare = rrcd5.Fields("SpesoValuta").Value
                ' The rate lookup is called once to test for a missing value and again to store
                ' it. When it returns nothing, 1 is used, so the currency amount is later taken as
                ' euros.
                If Not IsNt(F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno, rrcd5.Fields("descrizione").Value)) Then
                    rrcd1.Fields("Tasso").Value = F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno, rrcd5.Fields("descrizione").Value)
                Else
                    rrcd1.Fields("Tasso").Value = 1
                End If
            Else
                rrcd1.Fields("Tasso").Value = 1
                importo_da_trattare = rrcd5.Fields("Speso").Value
            End If
            ' Groups starting with "B.09" put the amount in the work fields; all other groups,
            ' "C.17" included, put it in the budget fields. The Previsionale insert sums only
            ' PrezzoBudget.
            If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                rrcd1.Fields("QuantitaALavoro").Value = 1
                rrcd1.Fields("PrezzoALavoro").Value = importo_da_trattare
                rrcd1.Fields("QuantitaBudget").Value = 0
                rrcd1.Fields("PrezzoBudget").Value = 0
            Else
                rrcd1.Fields("QuantitaALavoro").Value = 0
                rrcd1.Fields("PrezzoALavoro").Value = 0
                rrcd1.Fields("QuantitaBudget").Value = 1
                rrcd1.Fields("PrezzoBudget").Value = importo_da_trattare
            End If
            rrcd1.Fields("IdValuta").Value = rrcd5.Fields("IdValuta").Value
            ' Description, resource 4, unit "Mese" and payment type 1 are fixed for every row;
            ' payment type 1 later drives the due-date calculation.
            rrcd1.Fields("DescrizioneAttività").Value = "Oneri di struttura"
            rrcd1.Fields("idRisorsa").Value = 4
            rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value
            rrcd1.Fields("UMisura").Value = "Mese"
            ' In the first two passes the sede of competence comes from the ledger; the third pass
            ' sets it to 1.
            rrcd1.Fields("idsedecompetenza").Value = rrcd5.Fields("idsedecompetenza").Value
            rrcd1.Fields("IDPagamento").Value = 1
            rrcd1.Update()

            ' The bar is only advanced while it stays below its maximum. With a maximum of 100 and
            ' 8 rows, the eighth row would reach 100, which is not less than 100, so the bar is
            ' set straight to its maximum.
            If Passo_attuale + Passi < Avvio_budget.ProgressBar1.Maximum Then
                Passo_attuale = Passo_attuale + Passi
                Avvio_budget.ProgressBar1.Value = Passo_attuale
                Avvio_budget.ProgressBar2.Value = Passo_attuale
            Else
                Avvio_budget.ProgressBar1.Value = Avvio_budget.ProgressBar1.Maximum
            End If
            rrcd5.MoveNext()

        Loop
        ' Both recordsets are closed here because the same objects are reopened for the next pass,
        ' and opening an ADO recordset that is still open raises an error.
        rrcd1.Close()
        rrcd5.Close()
        ' The second definition keeps the same filters but takes only transactions that have a
        ' contact row of type 7, or with a state above 1, or with a sede above 1.
        sql = "drop view TotaliMensiliOng"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [TotaliMensiliOng] AS ("
        sql = sql + vbCrLf + " SELECT top 100 percent "
        sql = sql + vbCrLf + " SUM(ImportoDepositi - ImportoPrelievi) AS SpesoValuta,"
        sql = sql + vbCrLf + " SUM(EuroDepositi - EuroPrelievi) AS Speso,"
        sql = sql + vbCrLf + " partitadoppia.idprogetto , "
        sql = sql + vbCrLf + " partitadoppia.idValuta , "
        sql = sql + vbCrLf + " valute.descrizione , "
        sql = sql + vbCrLf + " partitadoppia.idconto , "
        sql = sql + vbCrLf + " partitadoppia.IDsedecompetenza, "
        sql = sql + vbCrLf + " Year(DataTransazione) as Anno, "
        sql = sql + vbCrLf + " Month(DataTransazione) as Mese, "
        sql = sql + vbCrLf + " conti.nomeconto,"
        sql = sql + vbCrLf + " conti.idgruppi"
        sql = sql + vbCrLf + " FROM "
        sql = sql + vbCrLf + " partitadoppia "
        sql = sql + vbCrLf + " INNER JOIN"
        sql = sql + vbCrLf + " conti ON partitadoppia.IDConto = conti.IdConto"
        sql = sql + vbCrLf + " INNER JOIN"
        sql = sql + vbCrLf + " valute ON partitadoppia.IDValuta = valute.Id"
        sql = sql + vbCrLf + " where "
        sql = sql + vbCrLf + " (conti.idgruppi like 'B.%'  "
        sql = sql + vbCrLf + " or "
        sql = sql + vbCrLf + " conti.idgruppi like 'C.17%') "
        sql = sql + vbCrLf + " and Year(DataTransazione) = " & Anno
        sql = sql + vbCrLf + " And (conti.IdMastro = 4)"
        sql = sql + vbCrLf + " And (conti.Idprogetto = 10000001)"
        ' Here EXISTS replaces NOT EXISTS, so only transactions carrying such a contact are
        ' summed, and the contact must have a positive id.
        sql = sql + vbCrLf + " and  exists (select numerotransazione from partitadoppia b"
        sql = sql + vbCrLf + " inner join contatti on  b.idcontatto= contatti.idcontatto"
        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        sql = sql + vbCrLf + " And ((contatti.idtipoanagrafica =7 ) or (contatti.idstato> 1) or (contatti.idsede> 1))"
        sql = sql + vbCrLf + " And b.Idcontatto > 0 )"

        ' The transitory, opening, closing and year-result exclusions are the same as in the first
        ' definition.
        sql = sql + vbCrLf + " and not exists (select numerotransazione from partitadoppia b"

        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        If F_UsaCaEconomico() Then
            sql = sql + vbCrLf + " and b.idconto = " & F_IdContoTransitorioE()
        Else
            sql = sql + vbCrLf + " and b.idconto = " & F_IdContoTransitorio()
        End If
        sql = sql + vbCrLf + ")"
        sql = sql + vbCrLf + " and not exists (select numerotransazione from partitadoppia b"
        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        sql = sql + vbCrLf + " and ("
        sql = sql + vbCrLf + " b.idconto = " & Id_contoApertura
        sql = sql + vbCrLf + " or b.idconto = " & Id_contoChiusuraE
        sql = sql + vbCrLf + " or b.idconto = " & Id_contoChiusuraP
        sql = sql + vbCrLf + " or b.idconto = " & F_ContoAvanzoEsercizioE()
        sql = sql + vbCrLf + " or b.idconto = " & F_ContoAvanzoEsercizioP()
        sql = sql + vbCrLf + "))"
        sql = sql + vbCrLf + " GROUP BY "
        sql = sql + vbCrLf + " partitadoppia.idprogetto , "
        sql = sql + vbCrLf + " partitadoppia.idValuta , "
        sql = sql + vbCrLf + " valute.descrizione , "
        sql = sql + vbCrLf + " partitadoppia.idconto , "
        sql = sql + vbCrLf + " partitadoppia.IDsedecompetenza, "
        sql = sql + vbCrLf + " Year(DataTransazione), "
        sql = sql + vbCrLf + " Month(DataTransazione), "
        sql = sql + vbCrLf + " conti.nomeconto,"
        sql = sql + vbCrLf + " conti.idgruppi"
        sql = sql + vbCrLf + " ORDER BY "
        sql = sql + vbCrLf + " partitadoppia.IDsedecompetenza, "
        sql = sql + vbCrLf + " partitadoppia.IDConto"
        sql = sql + vbCrLf + ")"
        EseguiSqlComm(sql)
        sql = "select "
        sql = sql + vbCrLf + " *"
        sql = sql + vbCrLf + " from  TotaliMensiliOng"
        ' The view was just redefined, so this recordset now holds the second set of totals.
        rrcd5.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Avvio_budget.ProgressBar2.Visible = True
        If rrcd5.EOF = False Then
            Passo_attuale = 0
            rrcd5.MoveLast()
            Passi = Avvio_budget.ProgressBar1.Maximum / rrcd5.RecordCount
            rrcd5.MoveFirst()
        Else
            Passo_attuale = rrcd5.AbsolutePosition
            Passi = Avvio_budget.ProgressBar1.Maximum / (200 - rrcd5.AbsolutePosition)
        End If
        ' The target year is not cleared again, so these rows are added to those of the first
        ' pass.
        TblOutput = "ProgettiDettaglioAttività "
        rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd5.EOF = False
            importo_da_trattare = 0
            Avvio_budget.ProgressBar2.Value = 0
            passoiniziale = Avvio_budget.ProgressBar2.Maximum / 2
            DataInizioMese = DateSerial(aa, rrcd5.Fields("Mese").Value, 1)
            DataFineMese = DateSerial(Year(DataInizioMese), Month(DataInizioMese) + 1, 0)
            rrcd1.AddNew()
            rrcd1.Fields("idProposta").Value = 10000001
            rrcd1.Fields("Inizio").Value = rrcd5.Fields("Mese").Value
            rrcd1.Fields("Durata").Value = 1
            rrcd1.Fields("StartDate").Value = DataInizioMese
            rrcd1.Fields("EndDate").Value = DataFineMese
            rrcd1.Fields("QuantitaBudget").Value = 0
            rrcd1.Fields("QuantitaALavoro").Value = 0
            rrcd1.Fields("PrezzoALavoro").Value = 0
            rrcd1.Fields("PrezzoBudget").Value = 0
            If rrcd5.Fields("IdValuta").Value > 1001 Then
                importo_da_trattare = rrcd5.Fields("SpesoValuta").Value
                If Not IsNt(F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno, rrcd5.Fields("descrizione").Value)) Then
                    rrcd1.Fields("Tasso").Value = F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno, rrcd5.Fields("descrizione").Value)
                Else
                    rrcd1.Fields("Tasso").Value = 1
                End If
            Else
                rrcd1.Fields("Tasso").Value = 1
                importo_da_trattare = rrcd5.Fields("Speso").Value
            End If
            If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                rrcd1.Fields("QuantitaALavoro").Value = 1
                rrcd1.Fields("PrezzoALavoro").Value = importo_da_trattare
                rrcd1.Fields("QuantitaBudget").Value = 0
                rrcd1.Fields("PrezzoBudget").Value = 0
            Else
                rrcd1.Fields("QuantitaALavoro").Value = 0
                rrcd1.Fields("PrezzoALavoro").Value = 0
                rrcd1.Fields("QuantitaBudget").Value = 1
                rrcd1.Fields("PrezzoBudget").Value = importo_da_trattare
            End If
            rrcd1.Fields("IdValuta").Value = rrcd5.Fields("IdValuta").Value
            rrcd1.Fields("DescrizioneAttività").Value = "Oneri di struttura"
            rrcd1.Fields("idRisorsa").Value = 4
            rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value
            rrcd1.Fields("UMisura").Value = "Mese"
            rrcd1.Fields("idsedecompetenza").Value = rrcd5.Fields("idsedecompetenza").Value
            rrcd1.Fields("IDPagamento").Value = 1
            rrcd1.Update()

            If Passo_attuale + Passi < Avvio_budget.ProgressBar1.Maximum Then
                Passo_attuale = Passo_attuale + Passi
                Avvio_budget.ProgressBar1.Value = Passo_attuale
                Avvio_budget.ProgressBar2.Value = Passo_attuale
            Else
                Avvio_budget.ProgressBar1.Value = Avvio_budget.ProgressBar1.Maximum
            End If
            rrcd5.MoveNext()

        Loop
        rrcd1.Close()
        rrcd5.Close()
        sql = "drop view TotaliMensiliOng"
        EseguiSqlComm(sql)
        ' The third definition drops the sede of competence from both SELECT and GROUP BY, so
        ' totals for different sedi in the same month, account and currency are merged into one
        ' row.
        sql = " CREATE VIEW [TotaliMensiliOng] AS ("
        sql = sql + vbCrLf + " SELECT top 100 percent "
        sql = sql + vbCrLf + " SUM(ImportoDepositi - ImportoPrelievi) AS SpesoValuta,"
        sql = sql + vbCrLf + " SUM(EuroDepositi - EuroPrelievi) AS Speso,"
        sql = sql + vbCrLf + " partitadoppia.idprogetto , "
        sql = sql + vbCrLf + " partitadoppia.idValuta , "
        sql = sql + vbCrLf + " valute.descrizione , "
        sql = sql + vbCrLf + " partitadoppia.idconto , "
        sql = sql + vbCrLf + " Year(DataTransazione) as Anno, "
        sql = sql + vbCrLf + " Month(DataTransazione) as Mese, "
        sql = sql + vbCrLf + " conti.nomeconto,"
        sql = sql + vbCrLf + " conti.idgruppi"
        sql = sql + vbCrLf + " FROM "
        sql = sql + vbCrLf + " partitadoppia "
        sql = sql + vbCrLf + " INNER JOIN"
        sql = sql + vbCrLf + " conti ON partitadoppia.IDConto = conti.IdConto"
        sql = sql + vbCrLf + " INNER JOIN"
        sql = sql + vbCrLf + " valute ON partitadoppia.IDValuta = valute.Id"
        sql = sql + vbCrLf + " where "
        sql = sql + vbCrLf + " (conti.idgruppi like 'B.%'  "
        sql = sql + vbCrLf + " or "
        sql = sql + vbCrLf + " conti.idgruppi like 'C.17%') "
        sql = sql + vbCrLf + " and Year(DataTransazione) = " & Anno
        sql = sql + vbCrLf + " And (conti.IdMastro = 4)"
        sql = sql + vbCrLf + " And (conti.Idprogetto = 10000001)"
        ' Only transactions with a contact that is not of type 7 and has state 1 and sede 1 are
        ' summed here.
        sql = sql + vbCrLf + " and  exists (select numerotransazione from partitadoppia b"
        sql = sql + vbCrLf + " inner join contatti on  b.idcontatto= contatti.idcontatto"
        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        sql = sql + vbCrLf + " And (not contatti.idtipoanagrafica =7 ) and (contatti.idstato= 1) and (contatti.idsede= 1)"
        sql = sql + vbCrLf + " And b.Idcontatto > 0 )"
        sql = sql + vbCrLf + " and not exists (select numerotransazione from partitadoppia b"

        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        If F_UsaCaEconomico() Then
            sql = sql + vbCrLf + " and b.idconto = " & F_IdContoTransitorioE()
        Else
            sql = sql + vbCrLf + " and b.idconto = " & F_IdContoTransitorio()
        End If
        sql = sql + vbCrLf + ")"
        sql = sql + vbCrLf + " and not exists (select numerotransazione from partitadoppia b"
        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        sql = sql + vbCrLf + " and ("
        sql = sql + vbCrLf + " b.idconto = " & Id_contoApertura
        sql = sql + vbCrLf + " or b.idconto = " & Id_contoChiusuraE
        sql = sql + vbCrLf + " or b.idconto = " & Id_contoChiusuraP
        sql = sql + vbCrLf + " or b.idconto = " & F_ContoAvanzoEsercizioE()
        sql = sql + vbCrLf + " or b.idconto = " & F_ContoAvanzoEsercizioP()
        sql = sql + vbCrLf + "))"
        sql = sql + vbCrLf + " GROUP BY "
        sql = sql + vbCrLf + " partitadoppia.idprogetto , "
        sql = sql + vbCrLf + " partitadoppia.idValuta , "
        sql = sql + vbCrLf + " valute.descrizione , "
        sql = sql + vbCrLf + " partitadoppia.idconto , "
        sql = sql + vbCrLf + " Year(DataTransazione), "
        sql = sql + vbCrLf + " Month(DataTransazione), "
        sql = sql + vbCrLf + " conti.nomeconto,"
        sql = sql + vbCrLf + " conti.idgruppi"
        sql = sql + vbCrLf + " ORDER BY "

        ' Without a sede column the result is ordered by account only.
        sql = sql + vbCrLf + " partitadoppia.IDConto"
        sql = sql + vbCrLf + ")"
        EseguiSqlComm(sql)
        sql = "select "
        sql = sql + vbCrLf + " *"
        sql = sql + vbCrLf + " from  TotaliMensiliOng"
        rrcd5.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Avvio_budget.ProgressBar2.Visible = True
        If rrcd5.EOF = False Then
            Passo_attuale = 0
            rrcd5.MoveLast()
            Passi = Avvio_budget.ProgressBar1.Maximum / rrcd5.RecordCount
            rrcd5.MoveFirst()
        Else
            Passo_attuale = rrcd5.AbsolutePosition
            Passi = Avvio_budget.ProgressBar1.Maximum / (200 - rrcd5.AbsolutePosition)
        End If
        TblOutput = "ProgettiDettaglioAttività "
        rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd5.EOF = False
            importo_da_trattare = 0
            Avvio_budget.ProgressBar2.Value = 0
            passoiniziale = Avvio_budget.ProgressBar2.Maximum / 2
            DataInizioMese = DateSerial(aa, rrcd5.Fields("Mese").Value, 1)
            DataFineMese = DateSerial(Year(DataInizioMese), Month(DataInizioMese) + 1, 0)
            rrcd1.AddNew()
            rrcd1.Fields("idProposta").Value = 10000001
            rrcd1.Fields("Inizio").Value = rrcd5.Fields("Mese").Value
            rrcd1.Fields("Durata").Value = 1
            rrcd1.Fields("StartDate").Value = DataInizioMese
            rrcd1.Fields("EndDate").Value = DataFineMese
            rrcd1.Fields("QuantitaBudget").Value = 0
            rrcd1.Fields("QuantitaALavoro").Value = 0
            rrcd1.Fields("PrezzoALavoro").Value = 0
            rrcd1.Fields("PrezzoBudget").Value = 0
            If rrcd5.Fields("IdValuta").Value > 1001 Then
                importo_da_trattare = rrcd5.Fields("SpesoValuta").Value
                If Not IsNt(F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno, rrcd5.Fields("descrizione").Value)) Then
                    rrcd1.Fields("Tasso").Value = F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno, rrcd5.Fields("descrizione").Value)
                Else
                    rrcd1.Fields("Tasso").Value = 1
                End If
            Else
                rrcd1.Fields("Tasso").Value = 1
                importo_da_trattare = rrcd5.Fields("Speso").Value
            End If
            If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                rrcd1.Fields("QuantitaALavoro").Value = 1
                rrcd1.Fields("PrezzoALavoro").Value = importo_da_trattare
                rrcd1.Fields("QuantitaBudget").Value = 0
                rrcd1.Fields("PrezzoBudget").Value = 0
            Else
                rrcd1.Fields("QuantitaALavoro").Value = 0
                rrcd1.Fields("PrezzoALavoro").Value = 0
                rrcd1.Fields("QuantitaBudget").Value = 1
                rrcd1.Fields("PrezzoBudget").Value = importo_da_trattare
            End If
            rrcd1.Fields("IdValuta").Value = rrcd5.Fields("IdValuta").Value
            rrcd1.Fields("DescrizioneAttività").Value = "Oneri di struttura"
            rrcd1.Fields("idRisorsa").Value = 4
            rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value
            rrcd1.Fields("UMisura").Value = "Mese"
            ' The view has no sede of competence column, so every row of this pass is assigned
            ' sede 1.
            rrcd1.Fields("idsedecompetenza").Value = 1
            rrcd1.Fields("IDPagamento").Value = 1
            rrcd1.Update()

            If Passo_attuale + Passi < Avvio_budget.ProgressBar1.Maximum Then
                Passo_attuale = Passo_attuale + Passi
                Avvio_budget.ProgressBar1.Value = Passo_attuale
                Avvio_budget.ProgressBar2.Value = Passo_attuale
            Else
                Avvio_budget.ProgressBar1.Value = Avvio_budget.ProgressBar1.Maximum
            End If
            rrcd5.MoveNext()

        Loop
        rrcd1.Close()
        rrcd5.Close()
        ' The array covers indexes 0 to 12. Entries that datereport does not fill keep the default
        ' date, whose year is 1, so the year test below skips them.
        Dim DataMensilita(12) As Date

        ' Only report dates for id 10000001 of kind "report" are read; periodo is used as the
        ' month index.
        rrcd1.Open("select * from datereport where id = 10000001 and kindofreport like 'report'order by periodo", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Do While rrcd1.EOF = False
            ' A periodo outside 0 to 12 raises an error; the handler skips that assignment and the
            ' loop goes on.
            DataMensilita(rrcd1.Fields("periodo").Value) = rrcd1.Fields("iddata").Value
            rrcd1.MoveNext()

        Loop

        rrcd1.Close()

        ' For each month whose report date falls in the target year, one column of the budget
        ' table is zeroed. Odd months use budget_1_k and even months budget_2_k, with k = (i + 1)
        ' \ 2, so month 7 maps to budget_1_4 and month 8 to budget_2_4.
        For i = 1 To 12
            Select Case Year(DataMensilita(i))
                ' Months whose date is not in the target year match this empty case and are left
                ' unchanged.
                Case Is <> aa
                Case Else
                    ' F_TabBudget supplies the name of the table. The UPDATE has no WHERE clause,
                    ' so the column is zeroed in every row of that table.
                    sql = "update " & F_TabBudget(10000001) & " set "
                    If i = 1 Then
                        sql = sql + vbCrLf + " budget_1_1 = 0"
                    ElseIf i = 2 Then
                        sql = sql + vbCrLf + " budget_2_1 = 0"
                    ElseIf i = 3 Then
                        sql = sql + vbCrLf + " budget_1_2 = 0"
                    ElseIf i = 4 Then
                        sql = sql + vbCrLf + " budget_2_2 = 0"
                    ElseIf i = 5 Then
                        sql = sql + vbCrLf + " budget_1_3 = 0"
                    ElseIf i = 6 Then
                        sql = sql + vbCrLf + " budget_2_3 = 0"
                    ElseIf i = 7 Then
                        sql = sql + vbCrLf + " budget_1_4 = 0"
                    ElseIf i = 8 Then
                        sql = sql + vbCrLf + " budget_2_4 = 0"
                    ElseIf i = 9 Then
                        sql = sql + vbCrLf + " budget_1_5 = 0"
                    ElseIf i = 10 Then
                        sql = sql + vbCrLf + " budget_2_5 = 0"
                    ElseIf i = 11 Then
                        sql = sql + vbCrLf + " budget_1_6 = 0"
                    ElseIf i = 12 Then
                        sql = sql + vbCrLf + " budget_2_6 = 0"
                    End If
                    EseguiSqlComm(sql)

            End Select

        Next i
        ' Only PrezzoBudget is summed, so B.09 rows, which carry their amount in PrezzoALavoro,
        ' add nothing to Budget or BudgetEuro. The grouping takes only the detail rows of the
        ' proposal in year Anno + 1.
        sql = "INSERT INTO "
        sql = sql + vbCrLf + " Previsionale"
        sql = sql + vbCrLf + " ("
        sql = sql + vbCrLf + " IdProgetto,"
        sql = sql + vbCrLf + " StartDate, "
        sql = sql + vbCrLf + " EndDate, "
        sql = sql + vbCrLf + " IdPagamento,"
        sql = sql + vbCrLf + " idrisorsa,"
        sql = sql + vbCrLf + " IdValuta, "
        sql = sql + vbCrLf + " tasso,"
        sql = sql + vbCrLf + " BudgetEuro,"
        sql = sql + vbCrLf + " idsedecompetenza,"
        sql = sql + vbCrLf + " idsede,"
        sql = sql + vbCrLf + " Budget"
        sql = sql + vbCrLf + " )"
        sql = sql + vbCrLf + " SELECT"
        sql = sql + vbCrLf + " IdProposta,"
        sql = sql + vbCrLf + " StartDate,"
        sql = sql + vbCrLf + " EndDate,"
        sql = sql + vbCrLf + " IdPagamento,"
        sql = sql + vbCrLf + " idrisorsa, "
        sql = sql + vbCrLf + " IdValuta,"
        sql = sql + vbCrLf + " tasso, "
        ' BudgetEuro divides each budget amount by its rate before summing. A PrezzoBudget of 1200
        ' with Tasso 1.2 gives 1000; euro rows with rate 1 keep their value.
        sql = sql + vbCrLf + " SUM(PrezzoBudget / Tasso) AS PrezzoBudget, "
        sql = sql + vbCrLf + " idsedecompetenza, "
        sql = sql + vbCrLf + " progetti.idsede, "
        ' Budget is the plain sum in the row's currency, so Budget and BudgetEuro match whenever
        ' the rate is 1.
        sql = sql + vbCrLf + " SUM(PrezzoBudget) As Expr1"
        sql = sql + vbCrLf + " From ProgettiDettaglioAttività"
        ' The join supplies the project's own sede, which is written to Previsionale next to the
        ' sede of competence.
        sql = sql + vbCrLf + " inner join progetti on progetti.id = ProgettiDettaglioAttività.IdProposta"
        sql = sql + vbCrLf + " where year(ProgettiDettaglioAttività.StartDate) = " & Anno + 1
        ' The account is not in the grouping, so all accounts that share month, payment, resource,
        ' currency, rate and sedi collapse into a single Previsionale row.
        sql = sql + vbCrLf + " GROUP BY "
        sql = sql + vbCrLf + " IdProposta, "
        sql = sql + vbCrLf + " StartDate, "
        sql = sql + vbCrLf + " EndDate, "
        sql = sql + vbCrLf + " IdPagamento,"
        sql = sql + vbCrLf + " idrisorsa, "
        sql = sql + vbCrLf + " IdValuta, "
        sql = sql + vbCrLf + " tasso,"
        sql = sql + vbCrLf + " progetti.idsede, "
        sql = sql + vbCrLf + " idsedecompetenza"
        ' The proposal filter is applied after grouping, so groups of other proposals in the
        ' target year are built and then dropped.
        sql = sql + vbCrLf + " HAVING"
        sql = sql + vbCrLf + " (IdProposta = " & Id_Progetto & " )"
        ' The same handler is set again, so an error in the insert is still shown and skipped.
        On Error GoTo Trappola1
        EseguiSqlComm(sql)
        sql = "select * from "
        sql = sql + vbCrLf + " Previsionale"
        sql = sql + vbCrLf + " where "
        sql = sql + vbCrLf + " IdProgetto = " & Id_Progetto
        ' All Previsionale rows of the project are read, not only those of the target year, so
        ' rows from other years also get their due date set again.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passo_attuale = 0
        Avvio_budget.ProgressBar1.Value = 0

        ' The progress bar is reset and the step is recomputed from the Previsionale row count, in
        ' the same way as in the loops above.
        If rrcd1.EOF = False Then
            rrcd1.MoveLast()
            Passi = Avvio_budget.ProgressBar1.Maximum / rrcd1.RecordCount
            rrcd1.MoveFirst()
        Else
            Passo_attuale = rrcd1.AbsolutePosition
            Passi = Avvio_budget.ProgressBar1.Maximum / (200 - rrcd1.AbsolutePosition)
        End If
        Do While rrcd1.EOF = False
            ' The due date is computed only when the amount, end date and payment type are all
            ' present; otherwise the row is written back unchanged.
            If IsNt(rrcd1.Fields("BudgetEuro").Value) = False And IsNt(rrcd1.Fields("EndDate").Value) = False And IsNt(rrcd1.Fields("IDPagamento").Value) = False Then

                ' After this call, element 1 of the shared DataPagamento array is read as the
                ' computed due date.
                Calcola_Data_scadenza(rrcd1.Fields("BudgetEuro").Value, rrcd1.Fields("EndDate").Value, rrcd1.Fields("IDPagamento").Value)
                ' When element 1 does not hold a date, the due date falls back to the end of the
                ' row's month.
                If IsDate(DataPagamento(1)) Then
                    rrcd1.Fields("DataScadenza").Value = DataPagamento(1)

                Else
                    rrcd1.Fields("DataScadenza").Value = rrcd1.Fields("EndDate").Value
                End If

            End If
            ' Update runs on every row, including rows the test above skipped, which changes
            ' nothing for them.
            rrcd1.Update()

            If Passo_attuale + Passi < Avvio_budget.ProgressBar1.Maximum Then
                Passo_attuale = Passo_attuale + Passi
                Avvio_budget.ProgressBar1.Value = Passo_attuale
            Else
                Avvio_budget.ProgressBar1.Value = Avvio_budget.ProgressBar1.Maximum
            End If
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()
        ' The progress bars are hidden only on this path; after an error they are hidden too,
        ' because the handler resumes at the next statement.
        Avvio_budget.ProgressBar1.Visible = False
        Avvio_budget.ProgressBar2.Visible = False
        ' Exit Sub stops normal flow from running into the handler below.
        Exit Sub
Trappola1:
        ' Resume Next returns to the statement after the one that failed, so the error message is
        ' the only sign that a step was skipped.
        MsgBox(Err.Description)
        Resume Next

    End Sub


End Module
