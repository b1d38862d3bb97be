' Builds next year's monthly forecast of structural costs for project 10000001 from the actual
' postings of a given year. The procedure rebuilds one view, TotaliMensiliOng, three times, each
' time with a different filter on the contacts linked to a transaction. It reads each version
' through rrcd5 and appends one PrevisionaleAnno row per view row through rrcd1, spreading the
' yearly total evenly over twelve months. The old forecast for the target year is deleted before
' the first insert, so running again replaces it. The recordsets, the connection cn and the
' progress counters are declared outside this procedure and shared with it.
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports ADODB
Imports System.Object
Partial Module CaricaProgettiInAttività

    ''' <summary>
    ''' Anno is the year whose postings are read, and the forecast is written for Anno + 1. Anno is
    ''' passed ByRef but is only read here.
    ''' </summary>
    Public Sub CaricaPrevisionaleDaBilancioTris(ByRef Anno As Integer)
        On Error GoTo errHand
        ' The queries and inserts below write the literal 10000001 and do not use this variable.
        Id_Progetto = 10000001
        ' Any failing statement jumps to errHand, which shows the message and stops the run. If
        ' the view does not exist yet, this drop fails silently and the run carries on.
        On Error Resume Next
        sql = "drop view TotaliMensiliOng"
        EseguiSqlComm(sql)
        On Error GoTo errHand

        ' First pass: totals per project, currency, account, IDsedecompetenza and year for
        ' postings in Anno on project 10000001 accounts under IdMastro 4 whose group code starts
        ' with B. or C.17. Each total is deposits minus withdrawals: SpesoValuta in the posting's
        ' currency and Speso in euro.
        sql = " CREATE VIEW [TotaliMensiliOng] AS ("
        sql = sql + vbCrLf + " SELECT  "
        sql = sql + vbCrLf + " SUM(ImportoDepositi - ImportoPrelievi) AS SpesoValuta,"
        sql = sql + vbCrLf + " SUM(EuroDepositi - EuroPrelievi) AS Speso,"
        sql = sql + vbCrLf + " partitadoppia.idprogetto , "
        sql = sql + vbCrLf + " partitadoppia.idValuta , "
        sql = sql + vbCrLf + " valute.descrizione , "
        sql = sql + vbCrLf + " partitadoppia.idconto , "
        sql = sql + vbCrLf + " partitadoppia.IDsedecompetenza, "
        sql = sql + vbCrLf + " Year(DataTransazione) as Anno, "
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
        sql = sql + vbCrLf + " conti.idgruppi like 'C.17%') and "
        ' The year is pasted into the SQL text, so with Anno = 2023 this clause reads
        ' Year(DataTransazione) = 2023.
        sql = sql + vbCrLf + " Year(DataTransazione) = " & Anno
        sql = sql + vbCrLf + " And (conti.IdMastro = 4)"
        sql = sql + vbCrLf + " And (conti.Idprogetto = 10000001)"
        ' Each NOT EXISTS looks at the other legs of the same transaction, matched on
        ' numerotransazione and idsede, and drops the whole transaction if any leg is on an
        ' excluded account. This one excludes the transitory account, taking the economic variant
        ' when F_UsaCaEconomico is true.
        sql = sql + vbCrLf + " and not exists (select numerotransazione from partitadoppia b"
        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "

        If F_UsaCaEconomico() Then
            sql = sql + vbCrLf + " and b.idconto = " & F_IdContoTransitorioE()

        Else
            sql = sql + vbCrLf + " and b.idconto = " & F_IdContoTransitorio()

        End If
        sql = sql + vbCrLf + ")"
        ' Also excludes transactions that touch the opening account or either closing account. The
        ' two F_ContoAvanzoEsercizio accounts are excluded only when IsNt returns false for their
        ' ids, so no clause is appended for them otherwise.
        sql = sql + vbCrLf + " and not exists (select numerotransazione from partitadoppia b"
        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        sql = sql + vbCrLf + " and ("
        sql = sql + vbCrLf + " b.idconto = " & Id_contoApertura()
        sql = sql + vbCrLf + " or b.idconto = " & Id_contoChiusuraE()
        sql = sql + vbCrLf + " or b.idconto = " & Id_contoChiusuraP()
        If Not IsNt(F_ContoAvanzoEsercizioE()) Then
            sql = sql + vbCrLf + " or b.idconto = " & F_ContoAvanzoEsercizioE()

        End If
        If Not IsNt(F_ContoAvanzoEsercizioP()) Then
            sql = sql + vbCrLf + " or b.idconto = " & F_ContoAvanzoEsercizioP()

        End If
        sql = sql + vbCrLf + "))"
        sql = sql + vbCrLf + " and not exists (select numerotransazione from partitadoppia b"
        sql = sql + vbCrLf + " inner join contatti on  b.idcontatto= contatti.idcontatto"
        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        ' For contacts whose idtipoanagrafica, idstato and idsede are not null, the two
        ' alternatives here are complements. This view therefore keeps only transactions with no
        ' leg linked to such a contact (idcontatto > 0). Passes two and three are the ones that
        ' take transactions with contacts.
        sql = sql + vbCrLf + " And (((contatti.idtipoanagrafica =7 ) or (contatti.idstato> 1) or (contatti.idsede> 1))"
        sql = sql + vbCrLf + " or ((not contatti.idtipoanagrafica =7 ) and (contatti.idstato= 1) and (contatti.idsede= 1)))"
        sql = sql + vbCrLf + " And b.Idcontatto > 0 )"
        ' Grouping by IDsedecompetenza gives one output row per account, currency and
        ' IDsedecompetenza value.
        sql = sql + vbCrLf + " GROUP BY "
        sql = sql + vbCrLf + " partitadoppia.idprogetto , "
        sql = sql + vbCrLf + " partitadoppia.idValuta , "
        sql = sql + vbCrLf + " valute.descrizione , "
        sql = sql + vbCrLf + " partitadoppia.idconto , "
        sql = sql + vbCrLf + " partitadoppia.IDsedecompetenza, "
        sql = sql + vbCrLf + " Year(DataTransazione), "
        sql = sql + vbCrLf + " conti.nomeconto,"
        sql = sql + vbCrLf + " conti.idgruppi"
        sql = sql + vbCrLf + ")"
        EseguiSqlComm(sql)

        ' Reads the whole view with a keyset cursor, and each row becomes one forecast row.
        sql = "select "
        sql = sql + vbCrLf + " *"
        sql = sql + vbCrLf + " from  TotaliMensiliOng"
        rrcd5.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Only the progress counters are touched here. On an empty view Passi becomes 5000. On a
        ' non-empty one Passi keeps its earlier value, and the cursor is left on the first row
        ' before the loop.
        If Not rrcd5.EOF Then
            Passo_attuale = 0
            rrcd5.MoveLast()
            rrcd5.MoveFirst()

        Else
            Passo_attuale = 0
            Passi = 5000

        End If
        ' Clears the forecast already stored for the target year before anything is inserted, so
        ' rerunning for the same Anno does not leave a second copy. Because + binds tighter than
        ' &, Anno = 2023 produces the text Anno = 2024.
        sql = "delete from PrevisionaleAnno where idproposta = 10000001 and Anno = " & Anno + 1
        EseguiSqlComm(sql)
        ' Also clears Previsionale rows for the project whose StartDate falls in the target year.
        ' Nothing later in this procedure writes Previsionale.
        sql = "delete from Previsionale where idprogetto = 10000001 and year(StartDate) = " & Anno + 1
        EseguiSqlComm(sql)


        ' Opens the table by name as an updatable keyset recordset so that AddNew and Update can
        ' append rows. Each pass reopens it because rrcd1 is closed at the end of every loop.
        TblOutput = "PrevisionaleAnno "
        rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The target year is stored in the Anno column of every row inserted by all three passes.
        Dim AnnoSuccessivo As Double = Anno + 1
        ' One forecast row is written per view row, with the same field layout in every pass.
        While Not rrcd5.EOF
            Dim Totale As Double
            Dim MeseDiSpesa As Double
            Totale = 0
            rrcd1.AddNew()
            rrcd1.Fields("idProposta").Value = 10000001
            rrcd1.Fields("DescrizioneAttività").Value = "Oneri di struttura"
            rrcd1.Fields("Anno").Value = AnnoSuccessivo
            rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value
            rrcd1.Fields("IdValuta").Value = rrcd5.Fields("IdValuta").Value
            ' Currency ids above 1001 get Tasso from F_CambioMaxDataInforEuro, called with the
            ' currency amount, the target year and the currency description. Ids up to 1001 get a
            ' rate of 1.
            If rrcd5.Fields("IdValuta").Value > 1001 Then
                rrcd1.Fields("Tasso").Value = F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno + 1, rrcd5.Fields("descrizione").Value)

            Else
                rrcd1.Fields("Tasso").Value = 1

            End If

            ' The same currency-id test chooses the source of the monthly figure: the currency
            ' amount above 1001, the euro amount otherwise. The yearly total is divided by 12 and
            ' rounded to 2 decimals, so the months may not add back exactly. For example, 1000
            ' gives 83.33 per month, or 999.96 over the year. Math.Round rounds midpoints to even,
            ' so 0.125 becomes 0.12.
            If rrcd5.Fields("IdValuta").Value > 1001 Then
                MeseDiSpesa = Math.Round(rrcd5.Fields("SpesoValuta").Value / 12, 2)

            Else
                MeseDiSpesa = Math.Round(rrcd5.Fields("Speso").Value / 12, 2)

            End If
            ' Precedente and Successivo are set to 0, so only the twelve month columns carry
            ' amounts.
            rrcd1.Fields("Precedente").Value = 0
            rrcd1.Fields("mese1").Value = MeseDiSpesa
            rrcd1.Fields("mese2").Value = MeseDiSpesa
            rrcd1.Fields("mese3").Value = MeseDiSpesa
            rrcd1.Fields("mese4").Value = MeseDiSpesa
            rrcd1.Fields("Mese5").Value = MeseDiSpesa
            rrcd1.Fields("Mese6").Value = MeseDiSpesa
            rrcd1.Fields("Mese7").Value = MeseDiSpesa
            rrcd1.Fields("Mese8").Value = MeseDiSpesa
            rrcd1.Fields("Mese9").Value = MeseDiSpesa
            rrcd1.Fields("Mese10").Value = MeseDiSpesa
            rrcd1.Fields("Mese11").Value = MeseDiSpesa
            rrcd1.Fields("Mese12").Value = MeseDiSpesa
            rrcd1.Fields("Successivo").Value = 0
            rrcd1.Fields("idRisorsa").Value = 4
            ' Copied from the view, which groups by IDsedecompetenza in this pass.
            rrcd1.Fields("idsedecompetenza").Value = rrcd5.Fields("idsedecompetenza").Value
            rrcd1.Update()
            rrcd5.MoveNext()
        End While
        ' Both recordsets are closed before the view is dropped and rebuilt for the next pass.
        rrcd1.Close()
        rrcd5.Close()
        ' Unlike the first drop, this one runs under errHand. The view exists at this point
        ' because it was just created.
        sql = "drop view TotaliMensiliOng"
        EseguiSqlComm(sql)

        ' Second pass: same totals and exclusions as the first, but only for transactions that
        ' have a leg linked to a contact whose idtipoanagrafica is 7, or whose idstato or idsede
        ' is above 1.
        sql = " CREATE VIEW [TotaliMensiliOng] AS ("
        ' TOP 100 PERCENT is what lets SQL Server accept the ORDER BY inside the view definition.
        sql = sql + vbCrLf + " SELECT top 100 percent "
        sql = sql + vbCrLf + " SUM(ImportoDepositi - ImportoPrelievi) AS SpesoValuta,"
        sql = sql + vbCrLf + " SUM(EuroDepositi - EuroPrelievi) AS Speso,"
        sql = sql + vbCrLf + " partitadoppia.idprogetto , "
        sql = sql + vbCrLf + " partitadoppia.idValuta , "
        sql = sql + vbCrLf + " valute.descrizione , "
        sql = sql + vbCrLf + " partitadoppia.idconto , "
        sql = sql + vbCrLf + " partitadoppia.IDsedecompetenza, "
        sql = sql + vbCrLf + " Year(DataTransazione) as Anno, "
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
        ' A single qualifying leg is enough to include the transaction.
        sql = sql + vbCrLf + " and  exists (select numerotransazione from partitadoppia b"
        sql = sql + vbCrLf + " inner join contatti on  b.idcontatto= contatti.idcontatto"
        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        sql = sql + vbCrLf + " And ((contatti.idtipoanagrafica =7 ) or (contatti.idstato> 1) or (contatti.idsede> 1))"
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
        sql = sql + vbCrLf + " b.idconto = " & Id_contoApertura()
        sql = sql + vbCrLf + " or b.idconto = " & Id_contoChiusuraE()
        sql = sql + vbCrLf + " or b.idconto = " & Id_contoChiusuraP()
        If Not IsNt(F_ContoAvanzoEsercizioE()) Then
            sql = sql + vbCrLf + " or b.idconto = " & F_ContoAvanzoEsercizioE()

        End If
        If Not IsNt(F_ContoAvanzoEsercizioP()) Then
            sql = sql + vbCrLf + " or b.idconto = " & F_ContoAvanzoEsercizioP()

        End If
        sql = sql + vbCrLf + "))"
        sql = sql + vbCrLf + " GROUP BY "
        sql = sql + vbCrLf + " partitadoppia.idprogetto , "
        sql = sql + vbCrLf + " partitadoppia.idValuta , "
        sql = sql + vbCrLf + " valute.descrizione , "
        sql = sql + vbCrLf + " partitadoppia.idconto , "
        sql = sql + vbCrLf + " partitadoppia.IDsedecompetenza, "
        sql = sql + vbCrLf + " Year(DataTransazione), "
        sql = sql + vbCrLf + " conti.nomeconto,"
        sql = sql + vbCrLf + " conti.idgruppi"
        ' A plain SELECT on the view is not guaranteed by SQL Server to return rows in this order.
        sql = sql + vbCrLf + " ORDER BY "
        sql = sql + vbCrLf + " partitadoppia.IDsedecompetenza, "
        sql = sql + vbCrLf + " partitadoppia.IDConto"
        sql = sql + vbCrLf + ")"

        EseguiSqlComm(sql)

        sql = "select "
        sql = sql + vbCrLf + " *"
        sql = sql + vbCrLf + " from  TotaliMensiliOng"
        ' Same read as the first pass, now over the contact-filtered totals.
        rrcd5.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd5.EOF Then
            Passo_attuale = 0
            rrcd5.MoveLast()
            rrcd5.MoveFirst()

        Else
            ' On an empty view Passi becomes 1, and Passo_attuale takes the recordset's
            ' AbsolutePosition instead of 0.
            Passo_attuale = rrcd5.AbsolutePosition
            Passi = 1

        End If
        TblOutput = "PrevisionaleAnno "
        ' Reopened because the first loop closed rrcd1. New rows go into the same table and target
        ' year.
        rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd5.EOF
            Dim Totale As Double
            Dim MeseDiSpesa As Double
            Totale = 0
            rrcd1.AddNew()
            rrcd1.Fields("idProposta").Value = 10000001
            rrcd1.Fields("DescrizioneAttività").Value = "Oneri di struttura"
            rrcd1.Fields("Anno").Value = AnnoSuccessivo
            rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value
            rrcd1.Fields("IdValuta").Value = rrcd5.Fields("IdValuta").Value
            If rrcd5.Fields("IdValuta").Value > 1001 Then
                rrcd1.Fields("Tasso").Value = F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno + 1, rrcd5.Fields("descrizione").Value)

            Else
                rrcd1.Fields("Tasso").Value = 1

            End If
            If rrcd5.Fields("IdValuta").Value > 1001 Then
                MeseDiSpesa = Math.Round(rrcd5.Fields("SpesoValuta").Value / 12, 2)

            Else
                MeseDiSpesa = Math.Round(rrcd5.Fields("Speso").Value / 12, 2)

            End If
            rrcd1.Fields("Precedente").Value = 0
            rrcd1.Fields("mese1").Value = MeseDiSpesa
            rrcd1.Fields("mese2").Value = MeseDiSpesa
            rrcd1.Fields("mese3").Value = MeseDiSpesa
            rrcd1.Fields("mese4").Value = MeseDiSpesa
            rrcd1.Fields("Mese5").Value = MeseDiSpesa
            rrcd1.Fields("Mese6").Value = MeseDiSpesa
            rrcd1.Fields("Mese7").Value = MeseDiSpesa
            rrcd1.Fields("Mese8").Value = MeseDiSpesa
            rrcd1.Fields("Mese9").Value = MeseDiSpesa
            rrcd1.Fields("Mese10").Value = MeseDiSpesa
            rrcd1.Fields("Mese11").Value = MeseDiSpesa
            rrcd1.Fields("Mese12").Value = MeseDiSpesa
            rrcd1.Fields("Successivo").Value = 0
            rrcd1.Fields("idRisorsa").Value = 4
            rrcd1.Fields("idsedecompetenza").Value = rrcd5.Fields("idsedecompetenza").Value
            rrcd1.Update()
            rrcd5.MoveNext()
        End While
        rrcd1.Close()

        rrcd5.Close()
        sql = "drop view TotaliMensiliOng"
        EseguiSqlComm(sql)

        ' Third pass: only transactions that have a leg linked to a contact with idtipoanagrafica
        ' other than 7 and with idstato and idsede both equal to 1. IDsedecompetenza is left out
        ' of both the columns and the GROUP BY, so amounts for all its values merge into one row
        ' per account and currency.
        sql = " CREATE VIEW [TotaliMensiliOng] AS ("
        sql = sql + vbCrLf + " SELECT top 100 percent "
        sql = sql + vbCrLf + " SUM(ImportoDepositi - ImportoPrelievi) AS SpesoValuta,"
        sql = sql + vbCrLf + " SUM(EuroDepositi - EuroPrelievi) AS Speso,"
        sql = sql + vbCrLf + " partitadoppia.idprogetto , "
        sql = sql + vbCrLf + " partitadoppia.idValuta , "
        sql = sql + vbCrLf + " valute.descrizione , "
        sql = sql + vbCrLf + " partitadoppia.idconto , "
        sql = sql + vbCrLf + " Year(DataTransazione) as Anno, "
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
        sql = sql + vbCrLf + " and  exists (select numerotransazione from partitadoppia b"
        sql = sql + vbCrLf + " inner join contatti on  b.idcontatto= contatti.idcontatto"
        sql = sql + vbCrLf + " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql + vbCrLf + " and b.idsede = partitadoppia.idsede "
        ' A contact with idtipoanagrafica 3, idstato 1 and idsede 1 qualifies here. Changing its
        ' idsede to 2 moves it to the second pass instead.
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
        sql = sql + vbCrLf + " b.idconto = " & Id_contoApertura()
        sql = sql + vbCrLf + " or b.idconto = " & Id_contoChiusuraE()
        sql = sql + vbCrLf + " or b.idconto = " & Id_contoChiusuraP()
        If Not IsNt(F_ContoAvanzoEsercizioE()) Then
            sql = sql + vbCrLf + " or b.idconto = " & F_ContoAvanzoEsercizioE()

        End If
        If Not IsNt(F_ContoAvanzoEsercizioP()) Then
            sql = sql + vbCrLf + " or b.idconto = " & F_ContoAvanzoEsercizioP()

        End If
        sql = sql + vbCrLf + "))"
        sql = sql + vbCrLf + " GROUP BY "
        sql = sql + vbCrLf + " partitadoppia.idprogetto , "
        sql = sql + vbCrLf + " partitadoppia.idValuta , "
        sql = sql + vbCrLf + " valute.descrizione , "
        sql = sql + vbCrLf + " partitadoppia.idconto , "
        sql = sql + vbCrLf + " Year(DataTransazione), "
        sql = sql + vbCrLf + " conti.nomeconto,"
        sql = sql + vbCrLf + " conti.idgruppi"
        ' Ordered by account only, because IDsedecompetenza is not among the columns.
        sql = sql + vbCrLf + " ORDER BY "
        sql = sql + vbCrLf + " partitadoppia.IDConto"
        sql = sql + vbCrLf + ")"
        EseguiSqlComm(sql)

        sql = "select "
        sql = sql + vbCrLf + " *"
        sql = sql + vbCrLf + " from  TotaliMensiliOng"
        rrcd5.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' On an empty view both counters are set explicitly, with Passi set to 1.
        If Not rrcd5.EOF Then
            Passo_attuale = 0
            rrcd5.MoveLast()
            rrcd5.MoveFirst()

        Else
            Passo_attuale = 0
            Passi = 1

        End If
        TblOutput = "PrevisionaleAnno "
        rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd5.EOF
            Dim Totale As Double
            Dim MeseDiSpesa As Double
            Totale = 0
            rrcd1.AddNew()
            rrcd1.Fields("idProposta").Value = 10000001
            rrcd1.Fields("DescrizioneAttività").Value = "Oneri di struttura"
            rrcd1.Fields("Anno").Value = AnnoSuccessivo
            rrcd1.Fields("idconto").Value = rrcd5.Fields("idconto").Value
            rrcd1.Fields("IdValuta").Value = rrcd5.Fields("IdValuta").Value
            If rrcd5.Fields("IdValuta").Value > 1001 Then
                rrcd1.Fields("Tasso").Value = F_CambioMaxDataInforEuro(rrcd5.Fields("SpesoValuta").Value, Anno + 1, rrcd5.Fields("descrizione").Value)

            Else
                rrcd1.Fields("Tasso").Value = 1

            End If
            If rrcd5.Fields("IdValuta").Value > 1001 Then
                MeseDiSpesa = Math.Round(rrcd5.Fields("SpesoValuta").Value / 12, 2)

            Else
                MeseDiSpesa = Math.Round(rrcd5.Fields("Speso").Value / 12, 2)

            End If
            rrcd1.Fields("Precedente").Value = 0
            rrcd1.Fields("mese1").Value = MeseDiSpesa
            rrcd1.Fields("mese2").Value = MeseDiSpesa
            rrcd1.Fields("mese3").Value = MeseDiSpesa
            rrcd1.Fields("mese4").Value = MeseDiSpesa
            rrcd1.Fields("Mese5").Value = MeseDiSpesa
            rrcd1.Fields("Mese6").Value = MeseDiSpesa
            rrcd1.Fields("Mese7").Value = MeseDiSpesa
            rrcd1.Fields("Mese8").Value = MeseDiSpesa
            rrcd1.Fields("Mese9").Value = MeseDiSpesa
            rrcd1.Fields("Mese10").Value = MeseDiSpesa
            rrcd1.Fields("Mese11").Value = MeseDiSpesa
            rrcd1.Fields("Mese12").Value = MeseDiSpesa
            rrcd1.Fields("Successivo").Value = 0
            rrcd1.Fields("idRisorsa").Value = 4
            ' The pass-three view has no IDsedecompetenza column, so every row written here gets
            ' 1.
            rrcd1.Fields("idsedecompetenza").Value = 1
            rrcd1.Fields("idRisorsa").Value = 4
            rrcd1.Update()
            rrcd5.MoveNext()
        End While

        ' Close_rrcd is called here instead of closing the two recordsets one by one. The third
        ' view is not dropped, and the next run's first drop removes it.
        Close_rrcd()

        Exit Sub
errHand:
        ' A failure in any step, including inside a loop, is reported and the run stops, so the
        ' forecast can end up partly written.
        MsgBox(Err.Description)
        ' Only open recordsets are handled, because the error may occur before either one is
        ' opened or after one has already been closed.
        If rrcd1.State = ObjectStateEnum.adStateOpen Then
            ' A row started with AddNew but not yet saved is cancelled first, so it is discarded
            ' rather than left pending when the recordset closes.
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        ' rrcd5 is read-only in practice here, so it is simply closed.
        If rrcd5.State = ObjectStateEnum.adStateOpen Then rrcd5.Close()
    End Sub


End Module
