' Spreads each project's account budgets over monthly activity rows, then copies the totals into
' the forecast table with due dates. Each project above a fixed id must pass VerificaBudget and
' have non-null budget sums. For it, each account with an approved or proposed budget is split
' period by period, where consecutive DateArray entries bound a period: a partial first month, a
' partial last month and a block of whole months in between. Each segment yields a main row, plus
' optional Altri and Terzi rows that share its amount by percentage. The project's rows are then
' grouped into Previsionale, and each forecast row gets a DataScadenza from Calcola_Data_scadenza.
Imports ADODB

Partial Module CaricaProgettiInAttività

    ''' <summary>
    ''' Walks the projects in rrcd25 one at a time, and a project that fails a check jumps to
    ''' Prossimo_progetto, which still runs the null clean-up and moves on. The recordsets rrcd25,
    ''' rrcd0, rrcd5 and rrcd1 are not declared in this procedure. ADO raises an error when Open is
    ''' called on a recordset that is already open, so they must be closed on entry, and each is
    ''' closed again before its next Open inside the loop.
    ''' </summary>
    Public Sub CaricaProgettiAttivitàMensili()
        ' *******************************************************************
        ' Selezione del Progetto, facendo il controllo della data di proroga
        ' ********************************************************************
        TblInput = "Select * from Progetti  where id  > 10000001"

        ' Only projects whose id is strictly greater than 10000001 are processed, in the order the
        ' database returns them.
        rrcd25.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ' **********************************
        ' Centralizzo flusso
        ' **********************************
        If rrcd25.EOF Then

        Else

            Dim DataFine As Date
            Dim mesiPrec As Double
            ' DifferenzaMesi holds a count of days in the first two segments and a count of
            ' calendar months in the third, where it becomes Durata and the divisor of the segment
            ' amount.
            Dim DifferenzaMesi As Integer
            Dim DurataDellaSpesa As Integer
            Dim DataFinale As Date
            ' PrezzoProporzionato is first the budget amount of the period, then the daily rate
            ' after dividing by the period length in days, and in the third segment the total for
            ' its whole months.
            Dim PrezzoProporzionato As Decimal
            ' QuotaSpese is the percentage left to the main resource once QuotaAltri and
            ' QuotaTerzi are taken out; with 20 and 10 it is 70.
            Dim QuotaSpese As Decimal
            Dim interim2 As Double
            ' DatFinOrig is the first day counted in the first and second segments, and DataFine
            ' is their last day.
            Dim DatFinOrig As Date
            Dim Datainizio As Date
            ' DatFin starts as the period end from DateArray and, from the second segment on,
            ' becomes the last day of the whole-month block.
            Dim DatFin As Date
            Dim mesi As Integer
            ' Mese is used as an index into DateArray and ends as the last period index handled.
            Dim Mese As Double

            ' One pass per project; every path, including the skips, reaches Prossimo_progetto and
            ' its MoveNext.
            Do Until rrcd25.EOF = True


                Dim idpro As Double
                ' The id is copied into idpro for the lookups here, but later steps read
                ' rrcd25.Fields("id") again, so both must refer to the same current row.
                idpro = rrcd25.Fields("id").Value
                ' The budget table name returned by F_TabBudget is concatenated straight into the
                ' SQL text of the queries below, so it has to be a valid table name in this
                ' database.
                Nome_tabella = F_TabBudget(idpro)
                ' *****************************************************************
                ' se è andato tutto bene continuo
                ' *****************************************************************
                If VerificaBudget(idpro) = True Then
                Else


                    GoTo prossimo_progetto
                End If
                ' *******************************************************************************
                ' verifichiamo quale data di proroga dovrà essere presa in considerazione
                ' *******************************************************************************
                interim2 = Seleziona_Interim(rrcd25.Fields("id").Value, F_DataProroga(idpro))
                ' ************************************************************************************
                ' Salto progetti che non hanno piu budget nella colonna approved o nella colonna proposal
                ' ************************************************************************************
                sql = "select "


                ' budget1 is the sum of Budget_1_1 alone, and budget2 is the sum of the other
                ' eleven columns added row by row. In SQL a row where any of those eleven columns
                ' is NULL adds NULL, which SUM ignores. So budget2 is NULL when the table has no
                ' rows or every row has a NULL among them.
                sql = sql & vbCrLf & "sum(Budget_1_1) as budget1,"
                sql = sql & vbCrLf & " sum(Budget_2_1 "
                sql = sql & vbCrLf & "+Budget_1_2 "
                sql = sql & vbCrLf & "+Budget_2_2"
                sql = sql & vbCrLf & "+Budget_1_3"
                sql = sql & vbCrLf & "+Budget_2_3 "
                sql = sql & vbCrLf & "+Budget_1_4"
                sql = sql & vbCrLf & "+Budget_2_4"
                sql = sql & vbCrLf & "+Budget_1_5"
                sql = sql & vbCrLf & "+Budget_2_5"
                sql = sql & vbCrLf & "+Budget_1_6 "
                sql = sql & vbCrLf & "+Budget_2_6) as budget2"

                sql = sql & vbCrLf & " from " & Nome_tabella


                ' ************************************************************************************
                ' Verifichiamo il budget
                ' ************************************************************************************
                rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' An aggregate query without GROUP BY returns exactly one row, so the two NULL
                ' checks are what decide whether the project is skipped.
                If rrcd0.EOF Then
                Else
                    ' rrcd0 is closed before each jump so the next project can open it again.
                    If IsNt(rrcd0.Fields("Budget1").Value) = True Then
                        rrcd0.Close()
                        GoTo prossimo_progetto
                    End If
                    If IsNt(rrcd0.Fields("Budget2").Value) = True Then
                        rrcd0.Close()
                        GoTo prossimo_progetto
                    End If
                End If
                rrcd0.Close()
                ' ************************************************************************
                ' Verifichiamo se su questo progetto ci sono delle locazioni
                ' che, in quanto tali, hanno PrezzoProporzionato su un mese intero
                ' *************************************************************************
                sql = "select "
                ' Every column of the budget table is fetched, together with contoreport and
                ' idgruppi from conti. The inner join drops budget rows whose idconto has no match
                ' in conti. The generation below reads idconto, IdValuta, QuotaAltri, QuotaTerzi
                ' and IdGruppi from each row.
                sql = sql & Nome_tabella & ".*,"
                sql = sql & vbCrLf & " conti.contoreport "
                sql = sql & vbCrLf & ", conti.idgruppi "

                sql = sql & vbCrLf & " from  " & Nome_tabella
                sql = sql & vbCrLf & " inner join conti on conti.idconto = "
                sql = sql & Nome_tabella & ".idconto"

                ' Accounts with a positive approved or a positive proposed budget are kept; the
                ' others get no activity rows.
                sql = sql & vbCrLf & " where  " & Nome_tabella & ".budgetapproved > 0" _
              & " or " & Nome_tabella & ".budgetproposal > 0"


                ' rrcd5 stays open through the whole account loop and is closed only after its
                ' last row.
                rrcd5.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


                ' DateArray is filled for this project before any account is processed. The period
                ' loop takes consecutive entries DateArray(i) and DateArray(i + 1) as the two ends
                ' of period i.
                Carica_Date_Array(rrcd25.Fields("id").Value, rrcd25.Fields("iddatestart").Value)
                ' ***************************************
                ' Cerchiamo il progetto
                ' ******************************************
                Do Until rrcd5.EOF = True
                    ' Existing activity rows are looked up per account and project. The same rrcd1
                    ' recordset is then used to add the new rows, which match its own filter.
                    TblOutput = "select * from ProgettiDettaglioAttività" _
                & " where " _
                & "idconto = " & rrcd5.Fields("idconto").Value _
                & " and idProposta = " & rrcd25.Fields("id").Value
                    ' The keyset cursor with pessimistic locking is what allows AddNew and Update
                    ' on rrcd1 below.
                    rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ' Any existing activity row of this project for this idconto skips generation for the account,
                    ' so its rows are not created a second time on a rerun.
                    If rrcd1.EOF = False Then

                    Else
                        mesiPrec = 0
                        ' **************************************************************
                        ' Determiniamo prima di tutto quanti mesi possiede il progetto
                        ' In base alla data fine definita sul progetto
                        ' **************************************************************
                        If IsNt(i) = True Then
                            i = 1
                        End If

                        ' Mese ends at the first index whose date is later than the F_DateProroga
                        ' date, or at 13 when the loop gives up after index 12 without testing
                        ' DateArray(13). If DateArray(1) is already later, Mese stays 1 and only
                        ' periods 0 and 1 are looked at.
                        Mese = 1
                        Do Until DateArray(Mese) > F_DateProroga(rrcd25.Fields("id").Value)
                            Mese = Mese + 1
                            If Mese > 12 Then Exit Do
                        Loop

                        ' Periods run from 0 to Mese and read DateArray(i + 1), so DateArray must
                        ' hold entries up to Mese + 1, that is up to index 14. The loop variable i
                        ' is not declared in this procedure.
                        For i = 0 To Mese
                            ' *************************************************************************
                            ' Compresa data Inizio
                            ' *************************************************************************
                            If i = 0 Then
                                ' The first period starts on DateArray(0) itself, and later
                                ' periods start the day after their opening boundary, since that
                                ' day closed the previous period. DateSerial rolls day + 1 over
                                ' month ends, so 31 Mar becomes 1 Apr.
                                Datainizio = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)))
                            Else
                                Datainizio = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)) + 1)
                            End If

                            DatFin = DateSerial(Year(DateArray(i + 1)), Month(DateArray(i + 1)), Day(DateArray(i + 1)))


                            DataFinale = DateSerial(Year(DateArray(i + 1)), Month(DateArray(i + 1)), Day(DateArray(i + 1)))


                            ' A period whose start equals its end is skipped, e.g. for i above 0
                            ' when DateArray(i + 1) is exactly one day after DateArray(i).
                            If Datainizio = DataFinale Then GoTo SaltaMese


                            ' ****************************************************
                            ' Prendiamo in considerazione solo il periodo fino alla data di scadenza
                            ' ****************************************************
                            If Datainizio > F_DateProroga(rrcd25.Fields("id").Value) Then
                                GoTo SaltaMese
                            End If


                            ' *********************************************************
                            ' PrezzoProporzionato totale mensilizzato sull'anno solare
                            ' *********************************************************
                            If IsNt(F_BudgetInterim(i + 1, Nome_tabella, rrcd5.Fields("IdValuta").Value, rrcd5.Fields("idconto").Value)) = True Then
                                GoTo SaltaMese
                            End If

                            ' ***************************************************************
                            ' Prima sequenza di date che partono dal primo giorno del mese
                            ' e arrivano fino al giorno di fine mese
                            ' ***************************************************************
                            DatFinOrig = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)) + 1)
                            ' Day 0 of the following month is the last day of DateArray(i)'s
                            ' month. The first segment counts the days from the day after
                            ' DateArray(i) to that month end: with DateArray(i) on 15 Mar,
                            ' DatFinOrig is 16 Mar, DataFine 31 Mar and DifferenzaMesi 16. With
                            ' DateArray(i) on 31 Mar the count is 0 and no first-segment rows are
                            ' written.
                            DataFine = DateSerial(Year(DateArray(i)), Month(DateArray(i)) + 1, 0)
                            DifferenzaMesi = DateDiff("d", DatFinOrig, DataFine) + 1

                            ' The period length counts both ends: 15 Mar and 14 Jun are 91 days
                            ' apart, so DurataDellaSpesa is 92. It is at least 1 as long as
                            ' DateArray is ascending.
                            DurataDellaSpesa = DateDiff("d", DateArray(i), DateArray(i + 1)) + 1

                            ' Period i is looked up in F_BudgetInterim as slot i + 1, the same
                            ' slot tested above.
                            PrezzoProporzionato = F_BudgetInterim(i + 1, Nome_tabella, F_ValutaReport(rrcd25.Fields("id").Value), rrcd5.Fields("idconto").Value)
                            ' The period budget becomes a daily rate: 9200 over 92 days gives 100
                            ' a day, so the 16-day first segment is worth 1600.
                            PrezzoProporzionato = PrezzoProporzionato / DurataDellaSpesa


                            'Aggiorniamo il progetto con le varie suddivisioni
                            'gestendo i casi prioritari
                            ' *****************************************************************
                            ' Se la differenza mesi è maggiore di zero
                            ' Posso associare al proponente
                            If DifferenzaMesi > 0 Then
                                ' Each segment writes up to three rows: the main one with
                                ' idRisorsa 1, then one with idRisorsa 5 when QuotaAltri is
                                ' present, then one with idRisorsa 2 when QuotaTerzi is present.
                                ' Each Update commits its row before the next AddNew starts.
                                rrcd1.AddNew()
                                rrcd1.Fields("idProposta").Value = rrcd25.Fields("id").Value

                                ' Inizio is the 1-based month number of the row, counted from
                                ' DateArray(0) by calendar-month boundaries: from 15 Mar to 1 Jun
                                ' DateDiff gives 3, so Inizio is 4.
                                rrcd1.Fields("Inizio").Value = DateDiff("m", DateArray(0), DateArray(i)) + 1
                                rrcd1.Fields("StartDate").Value = DateArray(i)
                                rrcd1.Fields("EndDate").Value = DateSerial(Year(DateArray(i)), Month(DateArray(i)) + 1, 0)
                                ' PrezzoBudget is the segment total rounded to cents before the
                                ' percentage split. It is recomputed the same way before each of
                                ' the three rows.
                                PrezzoBudget = CDbl(Math.Round(PrezzoProporzionato * DifferenzaMesi, 2))
                                rrcd1.Fields("Durata").Value = 1
                                rrcd1.Fields("Tasso").Value = F_TassoBudget(rrcd25.Fields("id").Value)
                                rrcd1.Fields("IdValuta").Value = F_ValutaReport(rrcd25.Fields("id").Value)
                                rrcd1.Fields("DescrizioneAttività").Value = "Attività progetto"
                                rrcd1.Fields("idRisorsa").Value = 1
                                rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value
                                rrcd1.Fields("UMisura").Value = "Mese"
                                ' Accounts whose group starts with B.09 are assigned to sede 1
                                ' whatever the project's idsede.
                                If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                                    rrcd1.Fields("idsedecompetenza").Value = 1
                                Else
                                    rrcd1.Fields("idsedecompetenza").Value = rrcd25.Fields("idsede").Value
                                End If
                                rrcd1.Fields("IDPagamento").Value = 1
                                ' Missing percentages count as 0. With QuotaAltri 20 and
                                ' QuotaTerzi 10 the main row gets 70 percent of 1600, that is
                                ' 1120, while the Altri and Terzi rows get 320 and 160.
                                QuotaSpese = 100 - IIf(IsNt(rrcd5.Fields("QuotaAltri").Value), 0, rrcd5.Fields("QuotaAltri").Value) - IIf(IsNt(rrcd5.Fields("QuotaTerzi").Value), 0, rrcd5.Fields("QuotaTerzi").Value)
                                ' Both quantity and price pairs are zeroed first, so the pair not
                                ' chosen below is stored as 0 rather than left empty.
                                rrcd1.Fields("QuantitaALavoro").Value = 0
                                rrcd1.Fields("PrezzoALavoro").Value = 0
                                rrcd1.Fields("QuantitaBudget").Value = 0
                                rrcd1.Fields("PrezzoBudget").Value = 0
                                If IsNt(QuotaSpese) = False Then
                                    ' This pattern, B.09.* with a dot, is stricter than the B.09*
                                    ' used for the sede: a group of exactly B.09 goes to sede 1
                                    ' but its amount lands in the Budget columns. Groups under
                                    ' B.09. put quantity 1 and the amount in the ALavoro columns,
                                    ' and all others in the Budget columns.
                                    If rrcd5.Fields("IdGruppi").Value Like "B.09.*" Then

                                        rrcd1.Fields("QuantitaALavoro").Value = 1
                                        rrcd1.Fields("PrezzoALavoro").Value = Math.Round(PrezzoBudget * CDbl(QuotaSpese) / 100, 2)
                                    Else

                                        rrcd1.Fields("QuantitaBudget").Value = 1
                                        rrcd1.Fields("PrezzoBudget").Value = Math.Round(PrezzoBudget * CDbl(QuotaSpese) / 100, 2)
                                    End If
                                End If
                                rrcd1.Update()
                                ' *****************************************
                                ' Definiamo la risorsa Altri
                                ' ******************************************
                                If IsNt(rrcd5.Fields("QuotaAltri").Value) = False Then
                                    rrcd1.AddNew()
                                    rrcd1.Fields("idRisorsa").Value = 5
                                    rrcd1.Fields("idProposta").Value = rrcd25.Fields("id").Value
                                    rrcd1.Fields("Inizio").Value = DateDiff("m", DateArray(0), DateArray(i)) + 1
                                    rrcd1.Fields("StartDate").Value = DateArray(i)
                                    rrcd1.Fields("EndDate").Value = DateSerial(Year(DateArray(i)), Month(DateArray(i)) + 1, 0)
                                    PrezzoBudget = CDbl(Math.Round(PrezzoProporzionato * DifferenzaMesi, 2))
                                    rrcd1.Fields("Durata").Value = 1
                                    rrcd1.Fields("QuantitaALavoro").Value = 0
                                    rrcd1.Fields("PrezzoALavoro").Value = 0
                                    If IsNt(rrcd1.Fields("Durata").Value) = True Then
                                        rrcd1.Fields("Durata").Value = 1
                                    End If

                                    rrcd1.Fields("Tasso").Value = F_TassoBudget(rrcd25.Fields("id").Value)

                                    rrcd1.Fields("IdValuta").Value = F_ValutaReport(rrcd25.Fields("id").Value)

                                    rrcd1.Fields("DescrizioneAttività").Value = "Attività progetto"


                                    rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value

                                    rrcd1.Fields("UMisura").Value = "Mese"

                                    If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                                        rrcd1.Fields("idsedecompetenza").Value = 1
                                    Else

                                        rrcd1.Fields("idsedecompetenza").Value = rrcd25.Fields("idsede").Value
                                    End If
                                    rrcd1.Fields("IDPagamento").Value = 1
                                    rrcd1.Fields("QuantitaBudget").Value = 0
                                    rrcd1.Fields("QuantitaALavoro").Value = 0
                                    rrcd1.Fields("PrezzoALavoro").Value = 0
                                    rrcd1.Fields("QuantitaBudget").Value = 0
                                    rrcd1.Fields("PrezzoBudget").Value = 0
                                    If rrcd5.Fields("IdGruppi").Value Like "B.09.*" Then
                                        rrcd1.Fields("QuantitaALavoro").Value = 1
                                        rrcd1.Fields("PrezzoALavoro").Value = Math.Round(PrezzoBudget * rrcd5.Fields("QuotaAltri").Value / 100, 2)
                                    Else

                                        rrcd1.Fields("QuantitaBudget").Value = 1
                                        rrcd1.Fields("PrezzoBudget").Value = Math.Round(PrezzoBudget * rrcd5.Fields("QuotaAltri").Value / 100, 2)
                                    End If

                                    rrcd1.Update()
                                End If

                                ' *****************************************
                                ' Definiamo la risorsa TERZI
                                ' ******************************************
                                If IsNt(rrcd5.Fields("QuotaTerzi").Value) = False Then
                                    rrcd1.AddNew()
                                    rrcd1.Fields("idRisorsa").Value = 2
                                    rrcd1.Fields("idProposta").Value = rrcd25.Fields("id").Value
                                    rrcd1.Fields("Inizio").Value = DateDiff("m", DateArray(0), DateArray(i)) + 1
                                    rrcd1.Fields("StartDate").Value = DateArray(i)
                                    rrcd1.Fields("EndDate").Value = DateSerial(Year(DateArray(i)), Month(DateArray(i)) + 1, 0)
                                    PrezzoBudget = CDbl(Math.Round(PrezzoProporzionato * DifferenzaMesi, 2))
                                    rrcd1.Fields("Durata").Value = 1
                                    rrcd1.Fields("QuantitaALavoro").Value = 0
                                    rrcd1.Fields("PrezzoALavoro").Value = 0
                                    If IsNt(rrcd1.Fields("Durata").Value) = True Then
                                        rrcd1.Fields("Durata").Value = 1
                                    End If

                                    rrcd1.Fields("Tasso").Value = F_TassoBudget(rrcd25.Fields("id").Value)

                                    rrcd1.Fields("IdValuta").Value = F_ValutaReport(rrcd25.Fields("id").Value)

                                    rrcd1.Fields("DescrizioneAttività").Value = "Attività progetto"


                                    rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value

                                    rrcd1.Fields("UMisura").Value = "Mese"

                                    If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                                        rrcd1.Fields("idsedecompetenza").Value = 1
                                    Else

                                        rrcd1.Fields("idsedecompetenza").Value = rrcd25.Fields("idsede").Value
                                    End If
                                    rrcd1.Fields("IDPagamento").Value = 1
                                    rrcd1.Fields("QuantitaALavoro").Value = 0
                                    rrcd1.Fields("PrezzoALavoro").Value = 0
                                    rrcd1.Fields("QuantitaBudget").Value = 0
                                    rrcd1.Fields("PrezzoBudget").Value = 0
                                    If rrcd5.Fields("IdGruppi").Value Like "B.09.*" Then
                                        rrcd1.Fields("QuantitaALavoro").Value = 1
                                        rrcd1.Fields("PrezzoALavoro").Value = Math.Round(PrezzoBudget * rrcd5.Fields("QuotaTerzi").Value / 100, 2)
                                    Else

                                        rrcd1.Fields("QuantitaBudget").Value = 1
                                        rrcd1.Fields("PrezzoBudget").Value = Math.Round(PrezzoBudget * rrcd5.Fields("QuotaTerzi").Value / 100, 2)
                                    End If

                                    rrcd1.Update()
                                End If
                                ' **********************************
                                ' Fissiamo l'ultima data dopo la prima sequenza di date
                                ' **********************************
                                Datainizio = DateSerial(Year(DateArray(i)), Month(DateArray(i)) + 1, 1)

                            Else
                                ' When DateArray(i) is a month end, this is the day right after
                                ' it, so the block follows with no gap.
                                Datainizio = DateSerial(Year(DateArray(i)), Month(DateArray(i)) + 1, 1)
                            End If

                            ' **********************************************************
                            ' Seconda parte di date che riguardano la parte finale
                            ' Quella da cui bisogna togliere le spese
                            ' PrezzoProporzionato va fatto a partire dall'ultima data utilizzata
                            ' *********************************************************
                            DataFinale = DateSerial(Year(DateArray(i + 1)), Month(DateArray(i + 1)), Day(DateArray(i + 1)))
                            ' The second segment covers the month of DateArray(i + 1) from its
                            ' first day up to DateArray(i + 1). So DifferenzaMesi equals that
                            ' date's day of the month: 14 for 14 Jun, giving 14 days at 100, a
                            ' total of 1400.
                            DatFinOrig = DateSerial(Year(DateArray(i + 1)), Month(DateArray(i + 1)), 1)
                            DataFine = DateSerial(Year(DateArray(i + 1)), Month(DateArray(i + 1)), Day(DateArray(i + 1)))
                            ' compresa anche la data di fine


                            DifferenzaMesi = DateDiff("d", DatFinOrig, DataFine) + 1
                            ' The daily rate is rebuilt exactly as for the first segment, so both
                            ' partial segments use the rate of the whole period.
                            DurataDellaSpesa = DateDiff("d", DateArray(i), DateArray(i + 1)) + 1
                            PrezzoProporzionato = F_BudgetInterim(i + 1, Nome_tabella, F_ValutaReport(rrcd25.Fields("id").Value), rrcd5.Fields("idconto").Value)
                            ' **********************************************************************************
                            ' Preso in considerazione l'aspetto del Prezzo Unitario
                            ' Idem per ore/lavoro
                            ' ***********************************************************************************
                            PrezzoProporzionato = PrezzoProporzionato / DurataDellaSpesa
                            ' Only an end date on day 1 to 27 of its month makes a separate second
                            ' segment. From day 28 on, for instance 28 Feb or 30 Jun, the end
                            ' month is left to the whole-month block, which then runs up to
                            ' DateArray(i + 1).
                            If DifferenzaMesi > 0 And DifferenzaMesi < 28 Then
                                rrcd1.AddNew()


                                rrcd1.Fields("idProposta").Value = rrcd25.Fields("id").Value


                                ' Inizio and StartDate use the first day of the end month, so
                                ' these rows start on a month boundary, unlike the first-segment
                                ' rows.
                                rrcd1.Fields("Inizio").Value = DateDiff("m", DateArray(0), DatFinOrig) + 1
                                rrcd1.Fields("StartDate").Value = DatFinOrig


                                rrcd1.Fields("EndDate").Value = DateSerial(Year(DateArray(i + 1)), Month(DateArray(i + 1)), Day(DateArray(i + 1)))
                                PrezzoBudget = CDbl(Math.Round(PrezzoProporzionato * DifferenzaMesi, 2))
                                rrcd1.Fields("Durata").Value = 1

                                If IsNt(rrcd1.Fields("Durata").Value) = True Then
                                    rrcd1.Fields("Durata").Value = 1
                                End If

                                rrcd1.Fields("QuantitaALavoro").Value = 0
                                rrcd1.Fields("PrezzoALavoro").Value = 0

                                rrcd1.Fields("Tasso").Value = F_TassoBudget(rrcd25.Fields("id").Value)

                                rrcd1.Fields("IdValuta").Value = F_ValutaReport(rrcd25.Fields("id").Value)

                                rrcd1.Fields("DescrizioneAttività").Value = "Attività progetto"


                                rrcd1.Fields("idRisorsa").Value = 1
                                rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value

                                rrcd1.Fields("QuantitaBudget").Value = 1

                                rrcd1.Fields("UMisura").Value = "Mese"


                                If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                                    rrcd1.Fields("idsedecompetenza").Value = 1
                                Else

                                    rrcd1.Fields("idsedecompetenza").Value = rrcd25.Fields("idsede").Value
                                End If
                                rrcd1.Fields("IDPagamento").Value = 1
                                rrcd1.Fields("idRisorsa").Value = 1
                                ' The percentage split is the same as in the first segment,
                                ' applied to this segment's total.
                                QuotaSpese = 100 - IIf(IsNt(rrcd5.Fields("QuotaAltri").Value), 0, rrcd5.Fields("QuotaAltri").Value) - IIf(IsNt(rrcd5.Fields("QuotaTerzi").Value), 0, rrcd5.Fields("QuotaTerzi").Value)
                                rrcd1.Fields("QuantitaALavoro").Value = 0
                                rrcd1.Fields("PrezzoALavoro").Value = 0
                                rrcd1.Fields("QuantitaBudget").Value = 0
                                rrcd1.Fields("PrezzoBudget").Value = 0
                                If IsNt(QuotaSpese) = False Then

                                    If rrcd5.Fields("IdGruppi").Value Like "B.09.*" Then

                                        rrcd1.Fields("QuantitaALavoro").Value = 1
                                        rrcd1.Fields("PrezzoALavoro").Value = Math.Round(PrezzoBudget * QuotaSpese / 100, 2)
                                    Else

                                        rrcd1.Fields("QuantitaBudget").Value = 1
                                        rrcd1.Fields("PrezzoBudget").Value = Math.Round(PrezzoBudget * QuotaSpese / 100, 2)
                                    End If
                                End If

                                rrcd1.Update()
                                ' *****************************************
                                ' Definiamo la risorsa Altri
                                ' ******************************************
                                If IsNt(rrcd5.Fields("QuotaAltri").Value) = False Then
                                    rrcd1.AddNew()
                                    rrcd1.Fields("idRisorsa").Value = 5
                                    rrcd1.Fields("idProposta").Value = rrcd25.Fields("id").Value
                                    rrcd1.Fields("Inizio").Value = DateDiff("m", DateArray(0), DatFinOrig) + 1
                                    rrcd1.Fields("StartDate").Value = DatFinOrig


                                    rrcd1.Fields("EndDate").Value = DateSerial(Year(DateArray(i + 1)), Month(DateArray(i + 1)), Day(DateArray(i + 1)))

                                    PrezzoBudget = CDbl(Math.Round(PrezzoProporzionato * DifferenzaMesi, 2))
                                    rrcd1.Fields("Durata").Value = 1
                                    rrcd1.Fields("QuantitaALavoro").Value = 0
                                    rrcd1.Fields("PrezzoALavoro").Value = 0

                                    If IsNt(rrcd1.Fields("Durata").Value) = True Then
                                        rrcd1.Fields("Durata").Value = 1
                                    End If


                                    rrcd1.Fields("Tasso").Value = F_TassoBudget(rrcd25.Fields("id").Value)
                                    rrcd1.Fields("IdValuta").Value = F_ValutaReport(rrcd25.Fields("id").Value)
                                    rrcd1.Fields("DescrizioneAttività").Value = "Attività progetto"


                                    rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value

                                    rrcd1.Fields("UMisura").Value = "Mese"

                                    If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                                        rrcd1.Fields("idsedecompetenza").Value = 1
                                    Else

                                        rrcd1.Fields("idsedecompetenza").Value = rrcd25.Fields("idsede").Value
                                    End If
                                    rrcd1.Fields("IDPagamento").Value = 1
                                    rrcd1.Fields("QuantitaALavoro").Value = 0
                                    rrcd1.Fields("PrezzoALavoro").Value = 0
                                    rrcd1.Fields("QuantitaBudget").Value = 0
                                    rrcd1.Fields("PrezzoBudget").Value = 0
                                    If rrcd5.Fields("IdGruppi").Value Like "B.09.*" Then
                                        rrcd1.Fields("QuantitaALavoro").Value = 1
                                        rrcd1.Fields("PrezzoALavoro").Value = Math.Round(PrezzoBudget * rrcd5.Fields("QuotaAltri").Value / 100, 2)
                                    Else

                                        rrcd1.Fields("QuantitaBudget").Value = 1
                                        rrcd1.Fields("PrezzoBudget").Value = Math.Round(PrezzoBudget * rrcd5.Fields("QuotaAltri").Value / 100, 2)
                                    End If

                                    rrcd1.Update()
                                End If
                                ' *****************************************
                                ' Definiamo la risorsa TERZI
                                ' ******************************************
                                If IsNt(rrcd5.Fields("QuotaTerzi").Value) = False Then
                                    rrcd1.AddNew()
                                    rrcd1.Fields("idRisorsa").Value = 2
                                    rrcd1.Fields("idProposta").Value = rrcd25.Fields("id").Value
                                    rrcd1.Fields("Inizio").Value = DateDiff("m", DateArray(0), DatFinOrig) + 1
                                    rrcd1.Fields("StartDate").Value = DatFinOrig


                                    rrcd1.Fields("EndDate").Value = DateSerial(Year(DateArray(i + 1)), Month(DateArray(i + 1)), Day(DateArray(i + 1)))
                                    PrezzoBudget = CDbl(Math.Round(PrezzoProporzionato * DifferenzaMesi, 2))
                                    rrcd1.Fields("Durata").Value = 1
                                    rrcd1.Fields("QuantitaALavoro").Value = 0
                                    rrcd1.Fields("PrezzoALavoro").Value = 0

                                    If IsNt(rrcd1.Fields("Durata").Value) = True Then
                                        rrcd1.Fields("Durata").Value = 1
                                    End If

                                    rrcd1.Fields("Tasso").Value = F_TassoBudget(rrcd25.Fields("id").Value)
                                    rrcd1.Fields("IdValuta").Value = F_ValutaReport(rrcd25.Fields("id").Value)
                                    rrcd1.Fields("DescrizioneAttività").Value = "Attività progetto"
                                    rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value
                                    rrcd1.Fields("UMisura").Value = "Mese"

                                    If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                                        rrcd1.Fields("idsedecompetenza").Value = 1
                                    Else

                                        rrcd1.Fields("idsedecompetenza").Value = rrcd25.Fields("idsede").Value
                                    End If
                                    rrcd1.Fields("IDPagamento").Value = 1
                                    rrcd1.Fields("QuantitaALavoro").Value = 0
                                    rrcd1.Fields("PrezzoALavoro").Value = 0
                                    rrcd1.Fields("QuantitaBudget").Value = 0
                                    rrcd1.Fields("PrezzoBudget").Value = 0
                                    If rrcd5.Fields("IdGruppi").Value Like "B.09.*" Then
                                        rrcd1.Fields("QuantitaALavoro").Value = 1
                                        rrcd1.Fields("PrezzoALavoro").Value = Math.Round(PrezzoBudget * rrcd5.Fields("QuotaTerzi").Value / 100, 2)
                                    Else

                                        rrcd1.Fields("QuantitaBudget").Value = 1
                                        rrcd1.Fields("PrezzoBudget").Value = Math.Round(PrezzoBudget * rrcd5.Fields("QuotaTerzi").Value / 100, 2)
                                    End If

                                    rrcd1.Update()
                                End If

                                ' ****************************************************************************
                                ' Terza parte di date che parte dalla data Fine, per tutti gli altri periodi di
                                ' proroga rispetto al pagamento fatto in un'unica data fine mese
                                ' Per terminare con la data di fine e senza togliere le spese
                                '
                                ' Partendo dalla data di fine periodo, togliamo le spese solo se ci sono..
                                ' ******************************************************************************
                                DatFin = DateSerial(Year(DateArray(i + 1)), Month(DateArray(i + 1)), 0)
                                ' ******************************************************************
                                ' Quando ho sforamento rispetto alla data di fine mese
                                ' ******************************************************************
                            Else
                                ' Without a second segment, the block runs through DateArray(i +
                                ' 1) itself.
                                DatFin = DateSerial(Year(DateArray(i + 1)), Month(DateArray(i + 1)), Day(DateArray(i + 1)))
                            End If
                            ' A third segment that would start after its end produces no rows.
                            If Datainizio > DatFin Then GoTo SaltaMese
                            mesi = DateDiff("m", Datainizio, DatFin) + 1

                            ' The third-segment total is the period's daily rate times the days in
                            ' the block: 1 Apr to 31 May is 61 days, so at 100 a day it is 6100.
                            DurataDellaSpesa = DateDiff("d", DateArray(i), DateArray(i + 1)) + 1
                            PrezzoProporzionato = F_BudgetInterim(i + 1, Nome_tabella, F_ValutaReport(rrcd25.Fields("id").Value), rrcd5.Fields("idconto").Value)
                            PrezzoProporzionato = PrezzoProporzionato / DurataDellaSpesa
                            DurataDellaSpesa = DateDiff("d", Datainizio, DatFin) + 1
                            PrezzoProporzionato = PrezzoProporzionato * DurataDellaSpesa
                            ' ***************************************
                            ' Carichiamo l'ultima data dopo la seconda sequenza di date
                            ' ****************************************
                            DifferenzaMesi = DateDiff("m", Datainizio, DatFin) + 1

                            ' ****************************************************
                            ' Non vanno fatte sulle parcelle
                            ' Escludiamo anche le spese varie
                            ' Carichiamo il PrezzoProporzionato
                            ' ********************************************************
                            ' Gestiamo tutte le opzioni a seconda delle  situazioni
                            ' del progetto.....
                            ' ********************************************************
                            If IsNt(mesi) = True Then mesi = 1

                            ' No error handler is active while the activity rows are written, so a
                            ' failing AddNew, field assignment or Update stops the procedure and
                            ' reaches the caller.
                            On Error GoTo 0
                            rrcd1.AddNew()


                            rrcd1.Fields("idProposta").Value = rrcd25.Fields("id").Value

                            ' Inizio counts from DateArray(0) to the first month of the block, the
                            ' same way as in the other segments.
                            rrcd1.Fields("Inizio").Value = DateDiff("m", DateArray(0), Datainizio) + 1


                            rrcd1.Fields("StartDate").Value = Datainizio


                            rrcd1.Fields("EndDate").Value = DatFin
                            ' Durata records how many months the row spans, and PrezzoBudget below
                            ' holds the amount for one month.
                            rrcd1.Fields("Durata").Value = DifferenzaMesi

                            If IsNt(rrcd1.Fields("Durata").Value) = True Then
                                rrcd1.Fields("Durata").Value = 1
                            End If

                            ' 6100 over 2 months gives 3050 per month, stored with quantity 1
                            ' before the percentage split.
                            PrezzoBudget = CDbl(Math.Round(PrezzoProporzionato / DifferenzaMesi, 2))
                            rrcd1.Fields("QuantitaALavoro").Value = 0
                            rrcd1.Fields("PrezzoALavoro").Value = 0


                            rrcd1.Fields("Tasso").Value = F_TassoBudget(rrcd25.Fields("id").Value)

                            rrcd1.Fields("IdValuta").Value = F_ValutaReport(rrcd25.Fields("id").Value)

                            rrcd1.Fields("DescrizioneAttività").Value = "Attività progetto"

                            rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value
                            rrcd1.Fields("QuantitaBudget").Value = 1
                            rrcd1.Fields("UMisura").Value = "Mese"

                            If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                                rrcd1.Fields("idsedecompetenza").Value = 1
                            Else

                                rrcd1.Fields("idsedecompetenza").Value = rrcd25.Fields("idsede").Value
                            End If
                            rrcd1.Fields("IDPagamento").Value = 1
                            rrcd1.Fields("idRisorsa").Value = 1
                            ' The same QuotaSpese split applies to the monthly amount, e.g. 70
                            ' percent of 3050 is 2135.
                            QuotaSpese = 100 - IIf(IsNt(rrcd5.Fields("QuotaAltri").Value), 0, rrcd5.Fields("QuotaAltri").Value) - IIf(IsNt(rrcd5.Fields("QuotaTerzi").Value), 0, rrcd5.Fields("QuotaTerzi").Value)
                            rrcd1.Fields("QuantitaALavoro").Value = 0
                            rrcd1.Fields("PrezzoALavoro").Value = 0
                            rrcd1.Fields("QuantitaBudget").Value = 0
                            rrcd1.Fields("PrezzoBudget").Value = 0

                            If IsNt(QuotaSpese) = False Then
                                If rrcd5.Fields("IdGruppi").Value Like "B.09.*" Then
                                    rrcd1.Fields("QuantitaALavoro").Value = 1
                                    rrcd1.Fields("PrezzoALavoro").Value = Math.Round(PrezzoBudget * CDbl(QuotaSpese) / 100, 2)
                                Else

                                    rrcd1.Fields("QuantitaBudget").Value = 1
                                    rrcd1.Fields("PrezzoBudget").Value = Math.Round(PrezzoBudget * CDbl(QuotaSpese) / 100, 2)
                                End If
                            End If

                            rrcd1.Update()
                            ' *****************************************
                            ' Definiamo la risorsa Altri
                            ' ******************************************
                            If IsNt(rrcd5.Fields("QuotaAltri").Value) = False Then
                                rrcd1.AddNew()
                                rrcd1.Fields("idRisorsa").Value = 5
                                rrcd1.Fields("Inizio").Value = DateDiff("m", DateArray(0), Datainizio) + 1

                                rrcd1.Fields("idProposta").Value = rrcd25.Fields("id").Value


                                rrcd1.Fields("StartDate").Value = Datainizio


                                rrcd1.Fields("EndDate").Value = DatFin
                                rrcd1.Fields("Durata").Value = DifferenzaMesi

                                If IsNt(rrcd1.Fields("Durata").Value) = True Then
                                    rrcd1.Fields("Durata").Value = 1
                                End If

                                PrezzoBudget = CDbl(Math.Round(PrezzoProporzionato / DifferenzaMesi, 2))


                                rrcd1.Fields("QuantitaALavoro").Value = 0
                                rrcd1.Fields("PrezzoALavoro").Value = 0

                                rrcd1.Fields("Tasso").Value = F_TassoBudget(rrcd25.Fields("id").Value)
                                rrcd1.Fields("IdValuta").Value = F_ValutaReport(rrcd25.Fields("id").Value)
                                rrcd1.Fields("DescrizioneAttività").Value = "Attività progetto"


                                rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value

                                rrcd1.Fields("UMisura").Value = "Mese"

                                If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                                    rrcd1.Fields("idsedecompetenza").Value = 1
                                Else

                                    rrcd1.Fields("idsedecompetenza").Value = rrcd25.Fields("idsede").Value
                                End If
                                rrcd1.Fields("IDPagamento").Value = 1
                                rrcd1.Fields("QuantitaALavoro").Value = 0
                                rrcd1.Fields("PrezzoALavoro").Value = 0
                                rrcd1.Fields("QuantitaBudget").Value = 0
                                rrcd1.Fields("PrezzoBudget").Value = 0

                                If rrcd5.Fields("IdGruppi").Value Like "B.09.*" Then
                                    rrcd1.Fields("QuantitaALavoro").Value = 1
                                    rrcd1.Fields("PrezzoALavoro").Value = Math.Round(PrezzoBudget * rrcd5.Fields("QuotaAltri").Value / 100, 2)
                                Else

                                    rrcd1.Fields("QuantitaBudget").Value = 1
                                    rrcd1.Fields("PrezzoBudget").Value = Math.Round(PrezzoBudget * rrcd5.Fields("QuotaAltri").Value / 100, 2)
                                End If


                                rrcd1.Update()
                            End If
                            ' *****************************************
                            ' Definiamo la risorsa TERZI
                            ' ******************************************
                            If IsNt(rrcd5.Fields("QuotaTerzi").Value) = False Then
                                rrcd1.AddNew()
                                rrcd1.Fields("idRisorsa").Value = 2
                                rrcd1.Fields("idProposta").Value = rrcd25.Fields("id").Value
                                rrcd1.Fields("Inizio").Value = DateDiff("m", DateArray(0), Datainizio) + 1

                                rrcd1.Fields("StartDate").Value = Datainizio
                                rrcd1.Fields("EndDate").Value = DatFin
                                rrcd1.Fields("Durata").Value = DifferenzaMesi

                                If IsNt(rrcd1.Fields("Durata").Value) = True Then
                                    rrcd1.Fields("Durata").Value = 1
                                End If

                                PrezzoBudget = CDbl(Math.Round(PrezzoProporzionato / DifferenzaMesi, 2))

                                rrcd1.Fields("QuantitaALavoro").Value = 0
                                rrcd1.Fields("PrezzoALavoro").Value = 0

                                rrcd1.Fields("Tasso").Value = F_TassoBudget(rrcd25.Fields("id").Value)
                                rrcd1.Fields("IdValuta").Value = F_ValutaReport(rrcd25.Fields("id").Value)
                                rrcd1.Fields("DescrizioneAttività").Value = "Attività progetto"


                                rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value

                                rrcd1.Fields("UMisura").Value = "Mese"

                                If rrcd5.Fields("IdGruppi").Value Like "B.09*" Then
                                    rrcd1.Fields("idsedecompetenza").Value = 1
                                Else

                                    rrcd1.Fields("idsedecompetenza").Value = rrcd25.Fields("idsede").Value
                                End If
                                rrcd1.Fields("IDPagamento").Value = 1
                                rrcd1.Fields("QuantitaALavoro").Value = 0
                                rrcd1.Fields("PrezzoALavoro").Value = 0
                                rrcd1.Fields("QuantitaBudget").Value = 0
                                rrcd1.Fields("PrezzoBudget").Value = 0


                                If rrcd5.Fields("IdGruppi").Value Like "B.09.*" Then
                                    rrcd1.Fields("QuantitaALavoro").Value = 1
                                    rrcd1.Fields("PrezzoALavoro").Value = Math.Round(PrezzoBudget * rrcd5.Fields("QuotaTerzi").Value / 100, 2)
                                Else

                                    rrcd1.Fields("QuantitaBudget").Value = 1
                                    rrcd1.Fields("PrezzoBudget").Value = Math.Round(PrezzoBudget * rrcd5.Fields("QuotaTerzi").Value / 100, 2)
                                End If


                                rrcd1.Update()

                            End If
' Every skip inside a period jumps here, so the next period of the same account is tried.
SaltaMese:
                        Next

                    End If

                    mesiPrec = 0
                    ' *****************************************
                    ' Chiudiamo il recordset relativo
                    ' alla tabella di dettaglio progetti
                    ' *****************************************
                    rrcd1.Close()
                    rrcd5.MoveNext()
                Loop

            ' rrcd5 is closed after the project's last account because the next project opens it
            ' again on its own budget table.
            rrcd5.Close()
            ' ****************************************************************
            ' fatto per gestire eventuali problemi di quella tabella
            ' ****************************************************************
            EseguiSqlComm("update ProgettiDettaglioAttività set QuantitaBudget = 0 where QuantitaBudget is null")
            EseguiSqlComm("update ProgettiDettaglioAttività set PrezzoBudget = 0 where PrezzoBudget is null")
            EseguiSqlComm("update ProgettiDettaglioAttività set QuantitaALavoro = 0 where QuantitaALavoro is null")
            EseguiSqlComm("update ProgettiDettaglioAttività set PrezzoALavoro = 0 where PrezzoALavoro is null")

            ' *******************************************************************
            ' Se il progetto ha budget lo possiamo caricare nella tabella di previsionale
            ' per avere tutto il mio budget spalmato sui 36 mesi
            ' *******************************************************************


            ' *******************************************************
            ' inseriamo in previsionale quanto caricato in progettiDettaglioAttività
            ' *******************************************************
            sql = "INSERT INTO "
            ' The forecast insert runs for every project that got past the budget checks, also
            ' when all its accounts already had activity rows and nothing new was generated.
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
            ' Only PrezzoBudget is summed, so rows whose amount sits in PrezzoALavoro, the B.09.
            ' groups, add nothing. BudgetEuro divides each amount by its Tasso before summing:
            ' 1120 at a Tasso of 1.12 gives 1000.
            sql = sql & vbCrLf & " SUM(PrezzoBudget / Tasso) AS PrezzoBudget, "
            sql = sql & vbCrLf & " idsedecompetenza, "
            sql = sql & vbCrLf & " progetti.idsede, "
            sql = sql & vbCrLf & " SUM(PrezzoBudget) As Expr1"
            sql = sql & vbCrLf & " From ProgettiDettaglioAttività"
            sql = sql & vbCrLf & " inner join progetti on progetti.id = ProgettiDettaglioAttività.IdProposta"


            ' Rows with the same project, dates, payment, resource, currency, rate and both sedes
            ' are merged. Matching segments of different accounts therefore become one forecast
            ' row per resource when their sede di competenza also matches.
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

            ' The HAVING clause keeps only the current project's groups; the id is concatenated as
            ' a number into the SQL text.
            sql = sql & vbCrLf & " (IdProposta = " & rrcd25.Fields("id").Value & " )"

            ' Errorhandler only runs Resume Next, so from here to the end of this project's pass an
            ' error still continues at the following statement instead of leaving the Sub.
            On Error GoTo Errorhandler
            EseguiSqlComm(sql)


            ' *******************************************************
            ' Inseriamo la data scadenza
            ' *******************************************************
            sql = "select * from "
            sql = sql & vbCrLf & " Previsionale"

            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " IdProgetto = " & rrcd25.Fields("id").Value
            ' All Previsionale rows of the project are reopened, including any present before this
            ' run, and each gets its due date recalculated.
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Do Until rrcd1.EOF
                ' A row is passed to Calcola_Data_scadenza only when BudgetEuro, EndDate and
                ' IDPagamento are all present. Other rows keep their values but still go through
                ' Update.
                If IsNt(rrcd1.Fields("BudgetEuro").Value) = False And IsNt(rrcd1.Fields("EndDate").Value) = False And IsNt(rrcd1.Fields("IDPagamento").Value) = False Then
                    ' DataPagamento(1) is read right after the call as its result. When it does
                    ' not hold a date, the row falls back to its own EndDate.
                    Calcola_Data_scadenza(rrcd1.Fields("BudgetEuro").Value, rrcd1.Fields("EndDate").Value, rrcd1.Fields("IDPagamento").Value)
                    If IsDate(DataPagamento(1)) = True Then
                        rrcd1.Fields("DataScadenza").Value = DataPagamento(1)
                    Else
                        rrcd1.Fields("DataScadenza").Value = rrcd1.Fields("EndDate").Value
                    End If

                End If
                rrcd1.Update()
                rrcd1.MoveNext()
            Loop

            ' rrcd1 is closed so the next project's account loop can open it again.
            rrcd1.Close()

' Skipped projects land here as well as completed ones, so the Passi reset, the null clean-up and
' MoveNext run for each project.
Prossimo_progetto:
            Passi = 0
            ' ****************************************************************
            ' fatto per gestire eventuali problemi di quella tabella
            ' ****************************************************************
            EseguiSqlComm("update ProgettiDettaglioAttività set QuantitaBudget = 0 where QuantitaBudget is null")
            EseguiSqlComm("update ProgettiDettaglioAttività set PrezzoBudget = 0 where PrezzoBudget is null")
            EseguiSqlComm("update ProgettiDettaglioAttività set QuantitaALavoro = 0 where QuantitaALavoro is null")
            EseguiSqlComm("update ProgettiDettaglioAttività set PrezzoALavoro = 0 where PrezzoALavoro is null")
            ' The handler set before the forecast insert is switched off here, so the next
            ' project's checks and generation run without it.
            On Error GoTo 0
                rrcd25.MoveNext()
            Loop

            ' Close_rrcd runs here once after the last project, and once more just below, since
            ' the statement after End If is reached in both branches.
            Close_rrcd()
        End If
        ' Also reached when the project query returned no rows.
        Close_rrcd()
        ' Exit Sub keeps the normal path from falling into Errorhandler.
        Exit Sub

Errorhandler:
        Resume Next
    End Sub

End Module
