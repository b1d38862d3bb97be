' Converts a project's unconfirmed foreign-currency movements to euro at one direct rate, then
' rebalances each transaction so rounding leaves no residue. An UPDATE first rewrites the euro
' amounts and the stored rate for rows in the chosen date window and currency. A grouped query
' then finds each transaction and site whose euro deposits and withdrawals no longer cancel, and
' posts the gap onto one row of that transaction. Both queries build the same filters, so the
' second sees the rows the first changed. Module-level state supplies the connection, table name,
' project id, SQL buffers and progress counters.
Partial Module GestionecambiProgetto
    Public Sub Applica_direttoNew(ByRef C_Valuta As Double,
                                  ByRef TassoCalcolato As Decimal,
                                  ByRef DataInizio As Date,
                                  ByRef DataFine As Date, ByRef Option5 As Boolean, ByRef DataF As Integer)
        Dim NumeroTransazione As Integer
        Dim Idsede As Integer
        Dim Differenza As Decimal


        Dim DataFineCalendari As String

        ' This value is concatenated into both queries as it is, unlike DataInizio and DataFine,
        ' which go through StringaData, so it must already be a valid SQL literal; only rows with
        ' DataTransazione after it are touched.
        DataFineCalendari = Funzioni_datadefinitiva.DataStartElaborazioneCambi()

        'verifico se è un progetto o contabilità
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"


        ' Resets the progress bar of each of these forms that is loaded, before any work starts.
        If TreatForms.IsLd("cambidiretti") Then CambiDiretti.ProgressBar1.Value = 0
        If TreatForms.IsLd("cambi") Then Cambi.ProgressBar1.Value = 0


        Passo_attuale = 0

        ' When IsNothing.IsNt reports the rate as missing, 1 is used, so the euro amounts equal
        ' the original amounts.
        If IsNothing.IsNt(TassoCalcolato) Then TassoCalcolato = 1

        sql = " update " & NomeContabilità & " set  "
        ' The rate is truncated to six decimals as an integer scale. For example, rate 3 gives
        ' 3000000, so an amount of 10 becomes round(10000000/3000000, 2) = 3.33.
        sql = sql & vbCrLf & " europrelievi = round(importoprelievi * 1000000/ " & Int(TassoCalcolato * 1000000) & ", 2),"
        sql = sql & vbCrLf & " eurodepositi = round(importodepositi * 1000000/ " & Int(TassoCalcolato * 1000000) & ", 2)"
        ' Stores the same truncated rate, so the saved rate matches the one used for the amounts.
        sql = sql & vbCrLf & ", tassocambio = round(" & Int(TassoCalcolato * 1000000) & "/1000000.0, 6)"

        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (SezIva =0 or SezIva is null) "

        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( "

        ' Picks the date column for the window: invoice date when DataF is 1, otherwise the report
        ' date when Option5 is set, otherwise the transaction date.
        If DataF = 1 Then
            sql = sql & vbCrLf & " datafattura "
        Else
            If Option5 = True Then
                sql = sql & vbCrLf & " DataReport "
            Else
                sql = sql & vbCrLf & " datatransazione "
            End If
        End If
        sql = sql & vbCrLf & " between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND " & StringaData(DataFine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " DataTransazione "
        sql = sql & vbCrLf & " > " & DataFineCalendari
        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " IdValuta = " & C_Valuta
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " Idprogettorendiconto = " & Id_Progetto

        sql = sql & vbCrLf & ")"

        ' The update runs before the grouped query below, which reads the euro amounts it has just
        ' written.
        cn.Execute(sql)
        Passo_attuale = Passo_attuale + Passi

        If TreatForms.IsLd("cambi") Then
            ' The counter wraps to 0 rather than exceeding the bar's Maximum, which would make the
            ' assignment fail.
            If Passo_attuale > Cambi.ProgressBar1.Maximum Then Passo_attuale = 0
            Cambi.ProgressBar1.Value = CInt(Passo_attuale)
        End If

        If TreatForms.IsLd("cambi_applica") Then
            If Passo_attuale > Cambi_applica.ProgressBar1.Maximum Then Passo_attuale = 0
            Cambi_applica.ProgressBar1.Value = CInt(Passo_attuale)

        End If

        ' la parte successiva serve a estrapolare gli eventuali !=0 da scaricare su un'altra transazione

        TblOutput = "SELECT "
        ' Per transaction and site, the net euro difference left by rounding. For example, a
        ' deposit of 10 and two withdrawals of 5 at rate 3 give 3.33 - (1.67 + 1.67) = -0.01.
        TblOutput = TblOutput & " sum(eurodepositi-europrelievi) as differenza,"
        TblOutput = TblOutput & " NumeroTransazione,"
        TblOutput = TblOutput & " idsede"
        TblOutput = TblOutput & " FROM " & NomeContabilità & " "
        TblOutput = TblOutput & " where "
        TblOutput = TblOutput & " (Definito =0 or Definito is null) "
        TblOutput = TblOutput & " and "
        TblOutput = TblOutput & " (SezIva =0 or SezIva is null) "
        TblOutput = TblOutput & " and "
        TblOutput = TblOutput & " ( "
        ' This filter uses the same date column as the update above.
        If DataF = 1 Then
            TblOutput = TblOutput & " datafattura "
        Else
            If Option5 = True Then
                TblOutput = TblOutput & " DataReport "
            Else
                TblOutput = TblOutput & " datatransazione "
            End If
        End If
        TblOutput = TblOutput & " between " & StringaData(DataInizio) & " AND " & StringaData(DataFine)
        TblOutput = TblOutput & ") and ("
        TblOutput = TblOutput & " DataTransazione "
        TblOutput = TblOutput & " > " & DataFineCalendari
        TblOutput = TblOutput & " ) "
        TblOutput = TblOutput & " and "
        TblOutput = TblOutput & " IdValuta = " & C_Valuta
        TblOutput = TblOutput & " and "
        TblOutput = TblOutput & " Idprogettorendiconto = " & Id_Progetto
        TblOutput = TblOutput & " group BY "
        TblOutput = TblOutput & " NumeroTransazione,"
        TblOutput = TblOutput & " idsede"
        TblOutput = TblOutput & " having"
        ' Only groups that do not net to exactly zero are returned.
        TblOutput = TblOutput & " sum(eurodepositi-europrelievi) > 0 "
        TblOutput = TblOutput & " or "
        TblOutput = TblOutput & " sum(eurodepositi-europrelievi) < 0 "
        TblOutput = TblOutput & " ORDER BY "
        TblOutput = TblOutput & " NumeroTransazione,"
        TblOutput = TblOutput & " idsede"

        rrcd10.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' Progress counters are cleared because the rebalancing loop does not report progress.
        Passi = 0
        Passo_attuale = 0

        ' When no transaction is unbalanced, nothing more is done.
        If rrcd10.EOF Then
        Else
            Do While Not rrcd10.EOF

                'Transazione Inf-Sup
                NumeroTransazione = CInt(rrcd10.Fields("numerotransazione").Value)
                Idsede = CInt(rrcd10.Fields("idsede").Value)
                Differenza = CDec(rrcd10.Fields("Differenza").Value)

                ' Rows whose difference IsNothing.IsNt flags are skipped without a correction.
                If IsNothing.IsNt(Differenza) Then GoTo 11

                'trovare la seconda transazione dove mettere la differenza
                sql = "select idtransazione, "
                ' A negative gap means withdrawals exceed deposits, so the largest deposit is
                ' raised; otherwise the largest withdrawal is raised. The search is limited to
                ' transaction number and site only.
                If Differenza < 0 Then
                    sql = sql & vbCrLf & " eurodepositi"
                    sql = sql & vbCrLf & " from " & NomeContabilità & " "
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " NumeroTransazione = " & NumeroTransazione
                    sql = sql & vbCrLf & " and idsede = " & Idsede
                    sql = sql & vbCrLf & " and eurodepositi > 0 and not eurodepositi is null "
                    sql = sql & vbCrLf & " order by eurodepositi DESC"
                    rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd13.EOF Then
                        rrcd13.MoveFirst()
                        ' Adding -Differenza makes the group net zero. In the example, the 3.33
                        ' deposit becomes 3.34.
                        rrcd13.Fields("eurodepositi").Value = rrcd13.Fields("eurodepositi").Value + (Differenza * (-1))
                        Call Cn_rrcd1Update(rrcd13)

                    End If
                Else
                    sql = sql & vbCrLf & " EuroPrelievi"
                    sql = sql & vbCrLf & " from " & NomeContabilità & " "
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " NumeroTransazione = " & NumeroTransazione
                    sql = sql & vbCrLf & " and idsede = " & Idsede
                    sql = sql & vbCrLf & " and europrelievi <> 0 and not europrelievi is null"
                    sql = sql & vbCrLf & " order by europrelievi desc"
                    rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd13.EOF Then
                        rrcd13.MoveFirst()
                        ' A positive gap is added to the withdrawal, which subtracts it from the
                        ' deposits-minus-withdrawals sum.
                        rrcd13.Fields("europrelievi").Value = rrcd13.Fields("europrelievi").Value + (Differenza)
                        Call Cn_rrcd1Update(rrcd13)
                    End If
                End If
                ' rrcd13 is closed on every path that opened it, so the next iteration can reopen
                ' it.
                rrcd13.Close()
11:

                rrcd10.MoveNext()
            Loop
        End If

        ' Errors are ignored here because either recordset may already be closed or never opened,
        ' for example when the loop did not run.
        On Error Resume Next
        rrcd13.Close()
        rrcd10.Close()


        Exit Sub
        Resume Next
        Resume Next

    End Sub

End Module
