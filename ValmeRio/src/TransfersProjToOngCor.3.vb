' Works out the euro value of a foreign-currency amount by a LIFO rule. The amount is matched
' against earlier positive balances on the transfers account, for the same project, currency and
' optional sites, taking the most recent days first. Each day is valued at its own gross-to-euro
' ratio. Calcola_Lifo checks the form inputs and fills NetTransferred and ExchangeRate from
' CambiUtilizza.Cambio. It then runs a total query and a per-day query through the shared rrcd0
' recordset on connection cn. The LIFO figure is written only to the Lifo box, because the shared
' partial fields are finally set to the spot conversion.
Imports ADODB

Partial Class TransfersProjToOngCor
    Inherits System.Windows.Forms.Form

    Private Sub Calcola_Lifo()
        Dim LenTbl As Integer
        Dim Dareavere As Decimal
        Dim InStrTbl As Integer

        ' Each guard leaves every output unchanged when IsNt flags the currency or the amount, or
        ' when the date is not a date. The currency and date cases also move focus to the control
        ' to fill.
        If IsNothing.IsNt(C_ValutaSC) = True Then
            DataCombo1.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(AmountInCurrency.Text) = True Then
            Exit Sub
        End If

        If IsDate(Iddate.Text) = False Then
            Iddate.Focus()
            Exit Sub
        End If
        ' This is the spot conversion at the chosen date, rounded to 2 decimals. It is the divisor
        ' of ExchangeRate below and is computed again at the end.
        NetTransferred.Text = FormatNumber(Math.Round(CambiUtilizza.Cambio(DataCombo1.Text, CDbl(AmountInCurrency.Text), Iddate.Text), 2), 2)

        ' Close_rrcd runs before rrcd0 is opened below, and again as the last step.
        Call Close_rrcd()

        'euro=lire
        If C_ValutaSC = 1001 Then
            Parziale_cambiato = AmountInCurrency.Text
            Parziale_Euro_Cambiato = AmountInCurrency.Text
            Lifo.Text = AmountInCurrency.Text
            Exit Sub
        End If
        'rapporto cambio
        If IsNothing.IsNt(AmountInCurrency.Text) = False And IsNothing.IsNt(NetTransferred.Text) = False Then
            ' Gross per euro, for example 1000 / 50 = 20.000000.
            ExchangeRate.Text = FormatNumber(Math.Round(CDbl(AmountInCurrency.Text) / CDbl(NetTransferred.Text), 6), 6)
        Else
            ExchangeRate.Text = FormatNumber(0, 6)
        End If

        TblInput = " SELECT "
        TblInput = TblInput & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
        TblInput = TblInput & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
        TblInput = TblInput & vbCrLf & " FROM partitadoppia   "
        TblInput = TblInput & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
        TblInput = TblInput & vbCrLf & " where "
        ' The cutoff is the day after Iddate, so "< cutoff" keeps every row dated on the chosen
        ' day whatever its time part. DateSerial rolls day 31 over into the next month.
        DComodo = DateSerial(Year(CDate(Iddate.Text)), Month(CDate(Iddate.Text)), Day(CDate(Iddate.Text)) + 1)
        TblInput = TblInput & vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"
        TblInput = TblInput & vbCrLf & " and idconto = " & F_ContoTransfers()
        If IsNothing.IsNt(C_SedeC) = False Then
            TblInput = TblInput & vbCrLf & " and idsedecompetenza = " & C_SedeC
        End If
        If UsaSedeAmm() = True Then
            If IsNothing.IsNt(C_SedeAmm) = False Then
                TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If
        End If
        TblInput = TblInput & vbCrLf & " and "
        TblInput = TblInput & vbCrLf & " idprogettorendiconto = " & C_ProgettoRendiconto
        TblInput = TblInput & vbCrLf & " and  "
        TblInput = TblInput & vbCrLf & " idValuta = " & C_ValutaSC

        ' This drops any transaction (same NumeroTransazione and idsede) that also has a row on
        ' one of the exchange-difference or exchange-risk accounts appended below.
        TblInput = TblInput & vbCrLf & " and (   NOT EXISTS"
        TblInput = TblInput & vbCrLf & "         (   SELECT  IdConto FROM  Partitadoppia AS B"
        TblInput = TblInput & vbCrLf & "  WHERE"
        TblInput = TblInput & vbCrLf & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
        TblInput = TblInput & vbCrLf & "     and B.idsede = Partitadoppia.idsede)"
        ' The length is saved so the InStr calls below search only text added after this point,
        ' where the earlier "and (   NOT EXISTS" cannot be found.
        LenTbl = Len(TblInput)
        If IsNothing.IsNt(Id_contoDiffCambioA) = False Then

            ' The first configured account opens " and (" and each later one adds " or ". With
            ' only P and risk-A set, this gives "and ( b.idconto = P or b.idconto = A".
            InStrTbl = InStr(LenTbl, TblInput, "and (")
            If InStrTbl = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
        End If

        If IsNothing.IsNt(Id_contoDiffCambioP) = False Then

            InStrTbl = InStr(LenTbl, TblInput, "and (")
            If InStrTbl = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
        End If

        If IsNothing.IsNt(Id_contoSpravvRischiCambioA) = False Then

            InStrTbl = InStr(LenTbl, TblInput, "and (")
            If InStrTbl = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
        End If

        If IsNothing.IsNt(Id_contoSpravvRischiCambioP) = False Then

            InStrTbl = InStr(LenTbl, TblInput, "and (")
            If InStrTbl = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
        End If

        ' The account group is closed only if one was opened.
        InStrTbl = InStr(LenTbl, TblInput, "and (")
        If InStrTbl > 0 Then
            TblInput = TblInput & ")"
        End If

        ' These close the subquery's parenthesis and then the outer "and (" before NOT EXISTS.
        TblInput = TblInput & "))  "
        ' Only a net outflow that is positive in both the currency and the euro columns counts.
        TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
        TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Importo_cambiato = CDbl(AmountInCurrency.Text) + 0
        If rrcd0.EOF = False Then
            ' This is the overall gross total under the same filters. An empty result counts as 0.
            Dareavere = rrcd0("grossbirr").Value
        Else

            Dareavere = 0
        End If

        rrcd0.Close()

        ' This query uses the same filters as the total above, but is split into one row per
        ' transaction date.
        TblInput = " SELECT "
        TblInput = TblInput & vbCrLf & " datatransazione, "
        TblInput = TblInput & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
        TblInput = TblInput & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
        TblInput = TblInput & vbCrLf & " FROM partitadoppia   "
        TblInput = TblInput & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
        TblInput = TblInput & vbCrLf & " where "
        DComodo = DateSerial(Year(CDate(Iddate.Text)), Month(CDate(Iddate.Text)), Day(CDate(Iddate.Text)) + 1)
        TblInput = TblInput & vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"
        TblInput = TblInput & vbCrLf & " and idconto = " & F_ContoTransfers()

        If IsNothing.IsNt(C_SedeC) = False Then
            TblInput = TblInput & vbCrLf & " and idsedecompetenza = " & C_SedeC
        End If
        If UsaSedeAmm() = True Then
            If IsNothing.IsNt(C_SedeAmm) = False Then
                TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If
        End If
        TblInput = TblInput & vbCrLf & " and "
        TblInput = TblInput & vbCrLf & " idprogettorendiconto = " & C_ProgettoRendiconto
        TblInput = TblInput & vbCrLf & " and  "
        TblInput = TblInput & vbCrLf & " idValuta = " & C_ValutaSC
        TblInput = TblInput & vbCrLf & " and (   NOT EXISTS"
        TblInput = TblInput & vbCrLf & "         (   SELECT  IdConto FROM  Partitadoppia AS B"
        TblInput = TblInput & vbCrLf & "  WHERE"
        TblInput = TblInput & vbCrLf & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
        TblInput = TblInput & vbCrLf & "     and B.idsede = Partitadoppia.idsede)"

        ' The search start is reset to the end of this second base query, for the same reason as
        ' before.
        LenTbl = Len(TblInput)

        If IsNothing.IsNt(Id_contoDiffCambioA) = False Then

            InStrTbl = InStr(LenTbl, TblInput, "and (")
            If InStrTbl = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
        End If

        If IsNothing.IsNt(Id_contoDiffCambioP) = False Then

            InStrTbl = InStr(LenTbl, TblInput, "and (")
            If InStrTbl = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
        End If

        If IsNothing.IsNt(Id_contoSpravvRischiCambioA) = False Then

            InStrTbl = InStr(LenTbl, TblInput, "and (")
            If InStrTbl = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
        End If

        If IsNothing.IsNt(Id_contoSpravvRischiCambioP) = False Then

            InStrTbl = InStr(LenTbl, TblInput, "and (")
            If InStrTbl = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
        End If

        InStrTbl = InStr(LenTbl, TblInput, "and (")
        If InStrTbl > 0 Then
            TblInput = TblInput & ")"
        End If

        TblInput = TblInput & "))  "
        TblInput = TblInput & vbCrLf & " group by datatransazione "
        TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
        TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"
        ' Newest days come first, so the loop uses the latest positive balances before older ones.
        TblInput = TblInput & vbCrLf & " order by datatransazione desc"

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ' The target is the entered amount, or 0 when no day qualifies, which leaves Lifo at 0.
        If rrcd0.EOF = False Then
            Importo_cambiato = CDbl(AmountInCurrency.Text) + 0
        Else
            Importo_cambiato = 0
        End If


        Euro_Cambiato = 0

        Parziale_cambiato = 0
        Parziale_Euro_Cambiato = 0

        ' Whole days are added while they stay under the target. For example, with a target of
        ' 1000, a day of 600/30 gives 600 and 30 euro. A next day of 800/50 would overshoot, so it
        ' is prorated below. If the days run out first, the euro total is the sum of all of them.
        Do While rrcd0.EOF = False

            If (Parziale_cambiato + rrcd0("grossbirr").Value) < Importo_cambiato Then
                Parziale_cambiato = Parziale_cambiato + rrcd0("grossbirr").Value
                Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + rrcd0("NetTransferred").Value

            Else

                ' If a day meets the target exactly, it is taken whole and no ratio is needed.
                If (Parziale_cambiato + rrcd0("grossbirr").Value) = Importo_cambiato Then
                    Parziale_cambiato = Parziale_cambiato + rrcd0("grossbirr").Value
                    Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + rrcd0("NetTransferred").Value
                    Exit Do
                End If
                rapporto = 0
                ' That day's gross per euro is 800 / 50 = 16. The remainder (1000 - 600) / 16 =
                ' 25, so the euro total becomes 55.
                rapporto = Math.Round((rrcd0("grossbirr").Value / rrcd0("NetTransferred").Value), 12)
                Parziale = Math.Round(((Importo_cambiato - Parziale_cambiato) / rapporto), 2)
                Parziale_cambiato = Importo_cambiato
                Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + Math.Round(Parziale, 6)
                Exit Do
            End If
            rrcd0.MoveNext()
        Loop

        ' Once the loop ends, the LIFO euro total is shown in Lifo. The shared partials are then
        ' set to the spot conversion and the full amount, not to the LIFO figures.
        Importo_cambiato = CDbl(AmountInCurrency.Text)
        Lifo.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
        Parziale_Euro_Cambiato = CDbl(Math.Round(CambiUtilizza.Cambio((DataCombo1.Text), CDbl(AmountInCurrency.Text), Iddate.Text), 2))
        Parziale_cambiato = CDbl(AmountInCurrency.Text)
        ' ExchangeRate is worked out again with the same formula as before the queries.
        If IsNothing.IsNt(AmountInCurrency.Text) = False And IsNothing.IsNt(NetTransferred.Text) = False Then
            ExchangeRate.Text = FormatNumber(Math.Round(CDbl(AmountInCurrency.Text) / CDbl(NetTransferred.Text), 6), 6)
        Else
            ExchangeRate.Text = FormatNumber(0, 6)
        End If

        Call Close_rrcd()
    End Sub
End Class
