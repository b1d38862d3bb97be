' Builds the periodic VAT settlement for the form's selected month or quarter by rebuilding the
' LiquidazioneIva table. ElaboraMensile validates the period, reads the period type from section 1
' of ivasezionale and clears the table. It can carry a positive credit from the previous period as
' an "AP" row, then sums partitadoppia movements per VAT treatment, section and rate into one row
' per bucket. Purchase and sales amounts go to separate column groups. ElaboraIntraMensile runs
' afterwards, then Ridimensiona.
Imports Syvabex.ModuliUniversali
Imports Syvabex.csDati

Partial Class I_IvaPreparaStampe
    Inherits System.Windows.Forms.Form

#Region "Mensile Plus Esportatore"

    Private Sub ElaboraMensile()

        ' Called before any recordset here is opened, and again at the end after
        ' ElaboraIntraMensile.
        Close_rrcd()

        ' The check uses the Liquidazione value the form holds at call time: 1 allows months up to
        ' 12, 3 allows quarters up to 4, and any other value skips both checks.
        Select Case Liquidazione

            Case 1 'Mensile

                If IsNothing.IsNt(Mese.Text) Then
                    MsgBox("Seleziona il mese")
                    Mese.Focus()
                    Exit Sub
                ElseIf Mese.Text > 12 Then
                    MsgBox("Seleziona il mese")
                    Mese.Focus()
                    Exit Sub
                End If

            Case 3 'Trimestrale

                If Mese.Text > 4 Then
                    MsgBox("Seleziona il trimestre") : Mese.Focus() : Exit Sub
                ElseIf IsNothing.IsNt(Mese.Text) Then
                    MsgBox("Seleziona il trimestre") : Mese.Focus() : Exit Sub
                End If

        End Select

        If IsNothing.IsNt(Anno.Text) Then MsgBox("Seleziona l'anno") : Anno.Focus() : Exit Sub

        ' Section id 1 decides whether the previous period is a month or a quarter; if that row is
        ' missing, Mese_Prima keeps whatever value it already had.
        TblInput = "select Liquidazione from ivasezionale where id = 1 "

        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        If rrcd0.EOF = False Then
            If rrcd0.Fields("Liquidazione").Value = 1 Then
                ' Day 0 resolves to the last day of the month before, so month 3 gives the last
                ' day of February and month 1 gives 31 December of the previous year.
                Mese_Prima = DateSerial(Anno.Text, Mese.Text, 0)
            Else
                ' Only the non-monthly branch copies the stored period type into Liquidazione, so
                ' the date range built below follows it.
                Liquidazione = rrcd0.Fields("Liquidazione").Value
                ' Each quarter maps to the last day of the quarter before it, e.g. quarter 3 gives
                ' DateSerial(Anno, 7, 0), which is 30 June.
                Select Case Mese.Text
                    Case 1 : Mese_Prima = DateSerial(Anno.Text, 1, 0)
                    Case 2 : Mese_Prima = DateSerial(Anno.Text, 4, 0)
                    Case 3 : Mese_Prima = DateSerial(Anno.Text, 7, 0)
                    Case 4 : Mese_Prima = DateSerial(Anno.Text, 10, 0)
                    ' Values other than 1 to 4 fall back to 31 December of the previous year, the
                    ' same date quarter 1 produces.
                    Case Else : Mese_Prima = DateSerial(Anno.Text - 1, 12, 31)
                End Select
            End If
        End If

        rrcd0.Close()

        ' The whole table is emptied, so every run rebuilds it from scratch and no totals from an
        ' earlier run survive.
        EseguiSqlComm("delete  from liquidazioneiva")

        ' A December date means the selected period is the first of the year (month 1 or quarter
        ' 1), so the carried credit comes from the previous year.
        If Month(Mese_Prima) = 12 Then
            ' Answering No skips the carry-forward entirely; in any other month the credit is
            ' carried without asking.
            If MsgBox("Deduco il credito dell'anno precedente?", vbYesNo) = vbNo Then
                GoTo passa
            End If
            ' DetrazioneDiretta is only ever set to True in this method, never cleared, so an
            ' earlier True stays.
            DetrazioneDiretta = True
        End If

        ' From here any error shows its message and execution continues with the statement after
        ' the one that failed.
        On Error GoTo errori
        TblInput = " select * from IvaMensile where iddata = " & StringaData(Mese_Prima)
        rrcd0.Open(tblinput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

        tblinput = " select * from LiquidazioneIva "
        rrcd1.Open(tblinput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

        ' Each IvaMensile row for the previous period with a positive SaldoCredito adds one "AP"
        ' row dated on that period's last day.
        Do Until rrcd0.EOF
            If rrcd0.Fields("iddata").Value = Mese_Prima And rrcd0.Fields("SaldoCredito").Value > 0 Then
                rrcd1.AddNew()
                rrcd1.Fields("periodo").Value = Mese_Prima
                rrcd1.Fields("Sigla").Value = "AP"
                rrcd1.Fields("SezIva").Value = 0
                rrcd1.Fields("IdValuta").Value = 1001
                rrcd1.Fields("TraIva").Value = 0
                rrcd1.Fields("descrizione").Value = "Riporto dal periodo precedente"
                rrcd1.Fields("Aliquota").Value = 0
                rrcd1.Fields("QuotaDeduzione").Value = 100
                rrcd1.Fields("AImponibileValuta").Value = 0
                rrcd1.Fields("AImponibileEuro").Value = 0
                rrcd1.Fields("AIvaDeducibile").Value = 0
                rrcd1.Fields("AIvaNonDeducibile").Value = 0
                rrcd1.Fields("VImponibileValuta").Value = 0
                rrcd1.Fields("VImponibileEuro").Value = 0
                rrcd1.Fields("VIvaDebito").Value = 0
                ' The carried credit ends up as deductible purchase VAT of the AP row, replacing
                ' the zero written a few lines above.
                rrcd1.Fields("AIvaDeducibile").Value = rrcd0.Fields("SaldoCredito").Value
                rrcd1.Update()

            End If

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd1.Close()

' Target of the No answer; the credit step is skipped but the period aggregation always runs.
Passa:
        ' Groups movements by treatment, section, VAT type, rate and deduction quota, summing
        ' foreign-currency and euro deposits and withdrawals for each group.
        tblinput = " SELECT "
        tblinput = tblinput & " IvaTrattamento.Sigla as Sigla,"
        tblinput = tblinput & " partitadoppia.SezIva,"
        tblinput = tblinput & " partitadoppia.TipoIva,"
        tblinput = tblinput & " partitadoppia.TraIva,"
        tblinput = tblinput & " partitadoppia.Aliquota,"
        tblinput = tblinput & " partitadoppia.QuotaDeduzione,"
        tblinput = tblinput & " Sum(partitadoppia.ImportoDepositi) AS [SommaDiImportoDepositi], "
        tblinput = tblinput & " Sum(partitadoppia.ImportoPrelievi) AS [SommaDiImportoPrelievi],"
        tblinput = tblinput & " Sum(partitadoppia.EuroDepositi) AS [SommaDiEuroDepositi], "
        tblinput = tblinput & " Sum(partitadoppia.EuroPrelievi) AS [SommaDiEuroPrelievi],"
        tblinput = tblinput & " IvaTrattamento.Sigla, IvaTipoTrattamento.Sigla,"
        tblinput = tblinput & " IvaTipoTrattamento.Tipo,"
        tblinput = tblinput & " IvaTrattamento.Descrizione,"
        tblinput = tblinput & " IvaTipoTrattamento.DetrazioneIva"
        tblinput = tblinput & " FROM partitadoppia "
        tblinput = tblinput & " INNER JOIN IvaTrattamento ON partitadoppia.TraIva = "
        tblinput = tblinput & " IvaTrattamento.IdAutoNumber "
        tblinput = tblinput & " INNER JOIN IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        tblinput = tblinput & " inner join ivasezionale on partitadoppia.SezIva=ivasezionale.id"
        tblinput = tblinput & " where ((DataTransazione BETWEEN"

        ' Builds the inclusive date range of the selected period; Mese_Prima is reused here as the
        ' first day, no longer the previous period's end.
        If Not IsNothing.IsNt(Liquidazione) Then
            If Liquidazione = 1 Then
                Mese_Prima = DateSerial(Anno.Text, Mese.Text, 1)
                tblinput = tblinput & StringaData(Mese_Prima)
                ' Month + 1 with day 0 is the month's last day; for month 12, DateSerial(Anno, 13,
                ' 0) resolves to 31 December.
                DataComodo = DateSerial(Anno.Text, Mese.Text + 1, 0)
                tblinput = tblinput & " and " & StringaData(DataComodo)
                tblinput = tblinput & " )"
            Else
                ' Quarters 2 to 4 get their own ranges; 1 and any other value fall to Case Else,
                ' January 1 to the last day of March.
                Select Case Mese.Text
                    Case 2
                        Mese_Prima = DateSerial(Anno.Text, 04, 1)
                        tblinput = tblinput & StringaData(Mese_Prima)
                        DataComodo = DateSerial(Anno.Text, 7, 0)
                        tblinput = tblinput & " and " & StringaData(DataComodo)
                        tblinput = tblinput & " )"
                    Case 3
                        Mese_Prima = DateSerial(Anno.Text, 07, 1)
                        tblinput = tblinput & StringaData(Mese_Prima)
                        DataComodo = DateSerial(Anno.Text, 10, 0)
                        tblinput = tblinput & " and " & StringaData(DataComodo)
                        tblinput = tblinput & " )"
                    Case 4
                        Mese_Prima = DateSerial(Anno.Text, 10, 1)
                        tblinput = tblinput & StringaData(Mese_Prima)
                        DataComodo = DateSerial(Anno.Text, 12, 31)
                        tblinput = tblinput & " and " & StringaData(DataComodo)
                        tblinput = tblinput & " )"
                    Case Else
                        Mese_Prima = DateSerial(Anno.Text, 1, 1)
                        tblinput = tblinput & StringaData(Mese_Prima)
                        DataComodo = DateSerial(Anno.Text, 04, 0)
                        tblinput = tblinput & " and " & StringaData(DataComodo)
                        tblinput = tblinput & " )"
                End Select
            End If
        Else
            ' With no period type, the start date is written as a literal converted with style 102
            ' (yyyy.mm.dd), and Val keeps only the numeric part of the fields.
            tblinput = tblinput & " CONVERT(DATETIME,'" & Val(Anno.Text) & "-" & Val(Mese.Text) & "-1',102) "
            DataComodo = DateSerial(Anno.Text, Mese.Text + 1, 0)
            tblinput = tblinput & " and " & StringaData(DataComodo)
            tblinput = tblinput & " )"
        End If

        ' The period's last day becomes the date stamped on every bucket row created below.
        Mese_Ultimo = DataComodo

        ' Drops movements with no VAT section and those whose treatment id is 1 or lower, then
        ' closes the WHERE parentheses.
        tblinput = tblinput & "  AND (Not (partitadoppia.SezIva) Is Null) AND ((partitadoppia.TraIva)>1))"

        tblinput = tblinput & " GROUP BY " _
            & " IvaTrattamento.Sigla," _
            & " partitadoppia.SezIva, " _
            & " partitadoppia.TipoIva, " _
            & " partitadoppia.TraIva, " _
            & " partitadoppia.Aliquota, " _
            & " partitadoppia.QuotaDeduzione, " _
            & " IvaTrattamento.Sigla, " _
            & " IvaTipoTrattamento.Sigla, " _
            & " IvaTipoTrattamento.Tipo, " _
            & " IvaTrattamento.Descrizione, " _
            & " IvaTipoTrattamento.DetrazioneIva"
        tblinput = tblinput & " order BY partitadoppia.TraIva"

        rrcd0.Open(tblinput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

        Do Until rrcd0.EOF

            ' Default bucket key is treatment code plus rate, e.g. Sigla "ES" with Aliquota 0
            ' gives "ES_0".
            Sigla = rrcd0.Fields("Sigla").Value & "_" & rrcd0.Fields("Aliquota").Value

            ' Partly deductible VAT rows are keyed "P_" plus rate, so they share a bucket with
            ' non-deductible rows that have a quota.
            If rrcd0.Fields("TraIva").Value = Tipo_IvaPD() Then

                Sigla = "P_" & rrcd0.Fields("Aliquota").Value

            ElseIf rrcd0.Fields("TraIva").Value = Tipo_IvaND() Then

                ' Non-deductible VAT with no deduction quota gets its own "F_" bucket; with a
                ' quota it joins the "P_" bucket of the same rate.
                If IsNothing.IsNt(rrcd0.Fields("QuotaDeduzione").Value) Then

                    Sigla = "F_" & rrcd0.Fields("Aliquota").Value

                Else

                    Sigla = "P_" & rrcd0.Fields("Aliquota").Value

                End If

            ElseIf Strings.Left(Sigla, 3) = "IVA" Then

                ' Other treatments whose code starts with "IVA" are keyed "I_" plus rate.
                Sigla = "I_" & rrcd0.Fields("Aliquota").Value

            End If

            tblinput = " select * from LiquidazioneIva"
            ' Single quotes in the key are doubled so the value stays a valid SQL string literal.
            tblinput = tblinput & " where sigla = '" & Replace(Mid(Sigla, 1, 5), "'", "''") & "' " _
                & "and SezIva = " & rrcd0.Fields("SezIva").Value

            ' For type 7 the deduction quota is part of the bucket key, so rows differing only by
            ' quota stay apart; for other types they merge.
            If rrcd0.Fields("Tipo").Value = 7 Then
                tblinput = tblinput & " and QuotaDeduzione = " & rrcd0.Fields("QuotaDeduzione").Value
            End If

            rrcd1.Open(tblinput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

            ' A missing bucket is created with every total at zero so the additions below start
            ' from 0.
            If rrcd1.EOF Then

                rrcd1.AddNew()

                On Error GoTo errori

                rrcd1.Fields("periodo").Value = Mese_Ultimo
                ' The lookup above and the value stored here both use only the first 5 characters
                ' of Sigla.
                rrcd1.Fields("Sigla").Value = Mid(Sigla, 1, 5)
                rrcd1.Fields("SezIva").Value = rrcd0.Fields("SezIva").Value
                rrcd1.Fields("TraIva").Value = rrcd0.Fields("TraIva").Value

                If Not IsNothing.IsNt(rrcd0.Fields("descrizione").Value) Then rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value

                If Not IsNothing.IsNt(rrcd0.Fields("Aliquota").Value) Then
                    ' Rates 41 or 74 turn DetrazioneDiretta on, but only when a new bucket is
                    ' created, not when one is reused.
                    If rrcd0.Fields("Aliquota").Value = 41 Or rrcd0.Fields("Aliquota").Value = 74 Then
                        DetrazioneDiretta = True
                    End If
                End If

                rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
                rrcd1.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
                rrcd1.Fields("AImponibileValuta").Value = 0
                rrcd1.Fields("AImponibileEuro").Value = 0
                rrcd1.Fields("AIvaDeducibile").Value = 0
                rrcd1.Fields("AIvaNonDeducibile").Value = 0
                rrcd1.Fields("VImponibileValuta").Value = 0
                rrcd1.Fields("VImponibileEuro").Value = 0
                rrcd1.Fields("VIvaDebito").Value = 0

            Else

                ' An existing bucket is updated on its first matching row, so totals keep
                ' accumulating there across groups.
                rrcd1.MoveFirst()

            End If

            ' Purchase side: any VAT type starting with "A", plus "RA".
            If Strings.Left(rrcd0.Fields("tipoiva").Value, 1) = "A" Or rrcd0.Fields("tipoiva").Value = "RA" Then

                ' Taxable amounts are deposits minus withdrawals, e.g. 1000 deposited and 200
                ' withdrawn add 800 to the purchase taxable total.
                If rrcd0.Fields("TraIva").Value <> Tipo_IvaND() And rrcd0.Fields("TraIva").Value <> Tipo_IvaPD() And rrcd0.Fields("TraIva").Value <> Tipo_Iva() Then

                    If Not IsNothing.IsNt(rrcd0.Fields("SommaDiImportoDepositi").Value) Then rrcd1.Fields("AImponibileValuta").Value = rrcd1.Fields("AImponibileValuta").Value + rrcd0.Fields("SommaDiImportoDepositi").Value

                    If Not IsNothing.IsNt(rrcd0.Fields("SommaDiImportoPrelievi").Value) Then rrcd1.Fields("AImponibileValuta").Value = rrcd1.Fields("AImponibileValuta").Value - rrcd0.Fields("SommaDiImportoPrelievi").Value
                    If Not IsNothing.IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AImponibileEuro").Value = rrcd1.Fields("AImponibileEuro").Value + rrcd0.Fields("SommaDiEuroDepositi").Value

                    If Not IsNothing.IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("AImponibileEuro").Value = rrcd1.Fields("AImponibileEuro").Value - rrcd0.Fields("SommaDiEuroPrelievi").Value

                ElseIf rrcd0.Fields("TraIva").Value = Tipo_Iva() Then

                    ' Ordinary VAT and partly deductible VAT both accumulate into deductible
                    ' purchase VAT.
                    If Not IsNothing.IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AIvaDeducibile").Value = rrcd1.Fields("AIvaDeducibile").Value + rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNothing.IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("AIvaDeducibile").Value = rrcd1.Fields("AIvaDeducibile").Value - rrcd0.Fields("SommaDiEuroPrelievi").Value

                ElseIf rrcd0.Fields("TraIva").Value = Tipo_IvaPD() Then

                    If Not IsNothing.IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AIvaDeducibile").Value = rrcd1.Fields("AIvaDeducibile").Value + rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNothing.IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("AIvaDeducibile").Value = rrcd1.Fields("AIvaDeducibile").Value - rrcd0.Fields("SommaDiEuroPrelievi").Value

                ElseIf rrcd0.Fields("TraIva").Value = Tipo_IvaND() Then

                    ' Non-deductible VAT accumulates in its own column with the same
                    ' deposit-minus-withdrawal sign.
                    If Not IsNothing.IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AIvaNonDeducibile").Value = rrcd1.Fields("AIvaNonDeducibile").Value + rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNothing.IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("AIvaNonDeducibile").Value = rrcd1.Fields("AIvaNonDeducibile").Value - rrcd0.Fields("SommaDiEuroPrelievi").Value

                End If

            ElseIf rrcd0.Fields("TraIva").Value <> Tipo_IvaND() And rrcd0.Fields("TraIva").Value <> Tipo_IvaPD() And rrcd0.Fields("TraIva").Value <> Tipo_Iva() Then

                ' Sales signs are reversed: withdrawals minus deposits, e.g. 1000 withdrawn and
                ' 100 deposited add 900 to the sales taxable total.
                If Not IsNothing.IsNt(rrcd0.Fields("SommaDiImportoDepositi").Value) Then rrcd1.Fields("VImponibileValuta").Value = rrcd1.Fields("VImponibileValuta").Value - rrcd0.Fields("SommaDiImportoDepositi").Value
                If Not IsNothing.IsNt(rrcd0.Fields("SommaDiImportoPrelievi").Value) Then rrcd1.Fields("VImponibileValuta").Value = rrcd1.Fields("VImponibileValuta").Value + rrcd0.Fields("SommaDiImportoPrelievi").Value

                If Not IsNothing.IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("VImponibileEuro").Value = rrcd1.Fields("VImponibileEuro").Value - rrcd0.Fields("SommaDiEuroDepositi").Value
                If Not IsNothing.IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("VImponibileEuro").Value = rrcd1.Fields("VImponibileEuro").Value + rrcd0.Fields("SommaDiEuroPrelievi").Value

            ElseIf rrcd0.Fields("TraIva").Value = Tipo_Iva() Then

                ' Only ordinary VAT counts as sales VAT due; sales rows with partly or
                ' non-deductible treatment match no branch and add nothing, though their bucket
                ' row is still created.
                If Not IsNothing.IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("VIvaDebito").Value = rrcd1.Fields("VIvaDebito").Value - rrcd0.Fields("SommaDiEuroDepositi").Value

                If Not IsNothing.IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("VIvaDebito").Value = rrcd1.Fields("VIvaDebito").Value + rrcd0.Fields("SommaDiEuroPrelievi").Value

            End If

            On Error GoTo errori
            ' Saves either the new or the reused row, then closes rrcd1 because the next group
            ' opens it again with its own query.
            rrcd1.Update()
            rrcd1.Close()

            rrcd0.MoveNext()

        Loop

        rrcd0.Close()

        ' Runs only after every group of the period has been written to LiquidazioneIva.
        ElaboraIntraMensile()

        Close_rrcd()

        ' Errors raised while resizing are ignored instead of reaching the handler below.
        On Error Resume Next
        Ridimensiona()

        Exit Sub

errori:

        ' After the message, Resume Next continues at the statement after the failing one, so the
        ' loops carry on with the next record.
        MsgBox(Err.Description)
        Resume Next

    End Sub

#End Region

End Class
