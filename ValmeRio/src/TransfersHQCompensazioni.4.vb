' Works out how much of the typed foreign-currency amount can be covered by earlier transfers, and
' what it is worth in euro, then writes the results back into the form's text boxes. Calcola_Tasso
' runs one aggregate query over the transfers account in partitadoppia to cap AmountInCurrency at
' the net balance available up to Iddate. For a currency code above 1001, a second query grouped
' by transaction date walks the balances newest first to build the euro equivalent and the
' exchange rate. Other codes take the amount itself as the euro value. The SQL text, the rrcd0
' recordset and the running totals are class-level fields shared with the rest of the form.
Imports ADODB
Imports System.Math
Partial Friend Class TransfersHQCompensazioni
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs a currency, an amount and a valid date before it runs any query; if one is missing it
    ''' returns, moving focus to the currency combo or the date box where that applies.
    ''' </summary>
    Private Sub Calcola_Tasso()
        Dim q As Integer
        Dim G_tasso As Decimal
        If IsNt(c_ValutaSC) Then
            DataCombo1.Focus()
            Exit Sub
        End If
        If IsNt(AmountInCurrency.Text) Then Exit Sub
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If

        ' TblInput is rebuilt from scratch here; the same filter text is repeated for the per-date
        ' query further down, so the two queries must be kept in step.
        Call close_rrcd()
        TblInput = " SELECT "
        TblInput += vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
        TblInput += vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
        TblInput += vbCrLf & " FROM partitadoppia   "
        TblInput += vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
        TblInput += vbCrLf & " where "
        ' DateSerial rolls an overflowing day into the next month, so 31 Jan gives 1 Feb, and the
        ' strict "<" then includes every transaction on the chosen date itself.
        DComodo = DateSerial(Year(CDate(Iddate.Text)), Month(CDate(Iddate.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(Iddate.Text)) + 1)
        TblInput += vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"
        TblInput += vbCrLf & " and idconto = " & F_ContoTransfers()
        ' The competence-site and administrative-site filters are added only when those selections
        ' are set, and the administrative one only when UsaSedeAmm allows it.
        If Not IsNt(c_SedeC) Then TblInput += vbCrLf & " and idsedecompetenza = " & c_SedeC
        If UsaSedeAmm() Then
            If Not IsNt(c_SedeAmm) Then TblInput += vbCrLf & " and idsedeamm = " & c_SedeAmm
        End If
        TblInput += vbCrLf & " and "
        TblInput += vbCrLf & " idprogettorendiconto = " & c_ProgettoRendiconto
        TblInput += vbCrLf & " and  "
        TblInput += vbCrLf & " idValuta = " & c_ValutaSC
        ' Excludes any transaction, matched on number and site, that also has a line on one of the
        ' configured exchange-difference or exchange-risk accounts; the account tests are chained
        ' below inside the subquery.
        TblInput += vbCrLf & " and (   NOT EXISTS"
        TblInput += vbCrLf & "         (   SELECT  IdConto FROM  Partitadoppia AS B"
        TblInput += vbCrLf & "  WHERE"
        TblInput += vbCrLf & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
        TblInput += vbCrLf & "     and B.idsede = Partitadoppia.idsede)"
        ' q marks the end of the fixed text, so the InStr calls only search the part added
        ' afterwards, where "and (" can appear only once it has been appended for the first
        ' account.
        q = Len(TblInput)
        ' The first configured account opens the group with " and (" and later ones join with " or
        ' ". With accounts A and P set, this gives "and ( b.idconto = A or b.idconto = P".
        If Not IsNt(Id_contoDiffCambioA()) Then
            Dim In_QB As Integer = InStr(q, TblInput, "and (", CompareMethod.Binary)
            If In_QB = 0 Then
                TblInput += vbCrLf & " and ("
            Else
                TblInput += vbCrLf & " or "
            End If
            TblInput += vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
        End If
        If Not IsNt(Id_contoDiffCambioP()) Then
            Dim In_QB As Integer = InStr(q, TblInput, "and (", CompareMethod.Binary)
            If In_QB = 0 Then
                TblInput += vbCrLf & " and ("
            Else
                TblInput += vbCrLf & " or "
            End If
            TblInput += vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
        End If
        If Not IsNt(Id_contoSpravvRischiCambioA()) Then
            Dim In_QB As Integer = InStr(q, TblInput, "and (", CompareMethod.Binary)
            If In_QB = 0 Then
                TblInput += vbCrLf & " and ("
            Else
                TblInput += vbCrLf & " or "
            End If
            TblInput += vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
        End If
        If Not IsNt(Id_contoSpravvRischiCambioP()) Then
            Dim In_QB As Integer = InStr(q, TblInput, "and (", CompareMethod.Binary)
            If In_QB = 0 Then
                TblInput += vbCrLf & " and ("

            Else
                TblInput += vbCrLf & " or "
            End If
            TblInput += vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
        End If
        ' Closes the account group only if it was opened; the following "))" then closes the NOT
        ' EXISTS subquery and the outer "and (" bracket.
        Dim Inf As Integer = InStr(q, TblInput, "and (", CompareMethod.Binary)
        If Inf > 0 Then TblInput += ")"

        TblInput += "))  "
        ' With no GROUP BY the whole filtered set forms one group, so this HAVING returns either a
        ' single row or nothing when either total is not positive.
        TblInput += vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
        TblInput += vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Importo_cambiato holds the amount as typed, before any cap is applied below.
        Importo_cambiato = CDbl(AmountInCurrency.Text) + 0
        If Not rrcd0.EOF Then
            ' Currency 1001 is compared against the euro-side total, and every other currency
            ' against the total in its own units.
            If c_ValutaSC = 1001 Then
                G_tasso = CDec(rrcd0!NetTransferred.Value)
            Else
                G_tasso = CDec(rrcd0!grossbirr.Value)
            End If
        Else

            G_tasso = 0
        End If
        If Not IsNt(G_tasso) Then
            ' A negative available balance stops the calculation and leaves every box unchanged.
            If G_tasso < 0 Then
                Call close_rrcd()
                Exit Sub
            End If
            ' If less is available than was typed, the amount is lowered to the available balance,
            ' e.g. 1,500 typed with 1,200 available becomes 1,200.00.
            If G_tasso < Importo_cambiato Then
                AmountInCurrency.Text = FormatNumber(G_tasso, 2)
                ' Both branches copy NetTransferred into CambiatiInforEuro and then take their
                ' difference.
                If Check1.CheckState = CheckState.Checked Then
                    CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                    DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
                Else
                    CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                    DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
                    CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                    DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
                End If
            End If
        End If
        rrcd0.Close()

        ' Only currency codes above 1001 go through the per-date allocation; the Else branch
        ' treats the amount as already in euro.
        If c_ValutaSC > 1001 Then
            TblInput = " SELECT "
            TblInput += vbCrLf & " datatransazione, "
            TblInput += vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
            TblInput += vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
            TblInput += vbCrLf & " FROM partitadoppia   "
            TblInput += vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
            TblInput += vbCrLf & " where "
            DComodo = DateSerial(Year(CDate(Iddate.Text)), Month(CDate(Iddate.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(Iddate.Text)) + 1)
            TblInput += vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"
            TblInput += vbCrLf & " and idconto = " & F_ContoTransfers()
            If Not IsNt(c_SedeC) Then TblInput += vbCrLf & " and idsedecompetenza = " & c_SedeC
            If UsaSedeAmm() Then
                If Not IsNt(c_SedeAmm) Then TblInput += vbCrLf & " and idsedeamm = " & c_SedeAmm
            End If
            TblInput += vbCrLf & " and "
            TblInput += vbCrLf & " idprogettorendiconto = " & c_ProgettoRendiconto
            TblInput += vbCrLf & " and  "
            TblInput += vbCrLf & " idValuta = " & c_ValutaSC
            TblInput += vbCrLf & " and (   NOT EXISTS"
            TblInput += vbCrLf & "         (   SELECT  IdConto FROM  Partitadoppia AS B"
            TblInput += vbCrLf & "  WHERE"
            TblInput += vbCrLf & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
            TblInput += vbCrLf & "     and B.idsede = Partitadoppia.idsede)"
            q = Len(TblInput)
            If Not IsNt(Id_contoDiffCambioA()) Then
                Dim In_QB As Integer = InStr(q, TblInput, "and (", CompareMethod.Binary)
                If In_QB = 0 Then
                    TblInput += vbCrLf & " and ("
                Else
                    TblInput += vbCrLf & " or "
                End If
                TblInput += vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
            End If
            If Not IsNt(Id_contoDiffCambioP()) Then
                Dim In_QB As Integer = InStr(q, TblInput, "and (", CompareMethod.Binary)
                If In_QB = 0 Then
                    TblInput += vbCrLf & " and ("
                Else
                    TblInput += vbCrLf & " or "
                End If
                TblInput += vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
            End If
            If Not IsNt(Id_contoSpravvRischiCambioA()) Then
                Dim In_QB As Integer = InStr(q, TblInput, "and (", CompareMethod.Binary)
                If In_QB = 0 Then
                    TblInput += vbCrLf & " and ("
                Else
                    TblInput += vbCrLf & " or "
                End If
                TblInput += vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
            End If
            If Not IsNt(Id_contoSpravvRischiCambioP()) Then
                Dim In_QB As Integer = InStr(q, TblInput, "and (", CompareMethod.Binary)
                If In_QB = 0 Then
                    TblInput += vbCrLf & " and ("

                Else
                    TblInput += vbCrLf & " or "
                End If
                TblInput += vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
            End If
            Inf = InStr(q, TblInput, "and (", CompareMethod.Binary)
            If Inf > 0 Then TblInput += ")"

            TblInput += "))  "
            ' Grouping by date gives one currency total and one euro total per day, and the
            ' descending order makes the loop below use the newest balances first.
            TblInput += vbCrLf & " group by datatransazione "
            TblInput += vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
            TblInput += vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"
            TblInput += vbCrLf & " order by datatransazione desc"

            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Reads the amount again so that any cap written by the first query is respected; with
            ' no rows the target is 0 and the loop is skipped.
            If Not rrcd0.EOF Then
                Importo_cambiato = CDbl(AmountInCurrency.Text) + 0
            Else
                Importo_cambiato = 0
            End If
            Euro_Cambiato = 0
            Parziale_cambiato = 0
            Parziale_Euro_Cambiato = 0
            ' Adds whole days until the target is met, splitting the day that would overshoot.
            ' Example with a target of 1000: day 1 is 600 and 20 euro, taken whole; day 2 is 800
            ' and 25 euro, so the ratio is 32, the remaining 400/32 gives 12.5, and the euro total
            ' is 32.5.
            Do While Not rrcd0.EOF
                If Parziale_cambiato + rrcd0!grossbirr.Value < Importo_cambiato Then
                    Parziale_cambiato += rrcd0!grossbirr.Value
                    Parziale_Euro_Cambiato += rrcd0!NetTransferred.Value

                ElseIf Parziale_cambiato + rrcd0!grossbirr.Value = Importo_cambiato Then
                    Parziale_cambiato += rrcd0!grossbirr.Value
                    Parziale_Euro_Cambiato += rrcd0!NetTransferred.Value
                    Exit Do
                Else
                    rapporto = 0
                    ' The ratio is currency units per euro for that day, kept to 12 decimals so
                    ' that dividing the leftover amount by it loses little before rounding to
                    ' cents.
                    rapporto = System.Math.Round(rrcd0!grossbirr.Value / rrcd0!NetTransferred.Value, 12)
                    Parziale = System.Math.Round((Importo_cambiato - Parziale_cambiato) / rapporto, 2)

                    ' The currency total is set to the target exactly, while the euro side gets
                    ' only the pro-rated part of the split day.
                    Parziale_cambiato = Importo_cambiato
                    Parziale_Euro_Cambiato += Round(Parziale, 6)
                    Exit Do
                End If
                rrcd0.MoveNext()
            Loop
            ' If the loop runs out of rows before reaching the target, these totals cover less
            ' than the target, and AmountInCurrency is lowered to match below.
            NetTransferred.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
            CambiatiInforEuro.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
            ' The rate is euro per currency unit; in the example, 32.5 / 1000 gives 0.032500. The
            ' rate and amount boxes are updated only when IsNt is false for the currency total.
            If Not IsNt(Parziale_cambiato) Then
                ExchangeRate.Text = FormatNumber(System.Math.Round(Parziale_Euro_Cambiato / Parziale_cambiato, 6), 6)
            End If
            If Not IsNt(Parziale_cambiato) Then
                AmountInCurrency.Text = FormatNumber(Parziale_cambiato, 2)
            End If


            ' The euro boxes are refreshed from the NetTransferred value just written, in the same
            ' way as after the first query.
            If Check1.CheckState = CheckState.Checked Then
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
            Else
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
            End If
            Call close_rrcd()
        Else
            ' For currency codes up to 1001, the euro value equals the amount itself, so the rate
            ' below works out as 1 whenever the amount passes IsNt.
            Parziale_Euro_Cambiato = CDbl(AmountInCurrency.Text) + 0
            Parziale_cambiato = CDbl(AmountInCurrency.Text) + 0
            NetTransferred.Text = FormatNumber(Parziale_Euro_Cambiato, 2)

            NetTransferred.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
            If Check1.CheckState = CheckState.Checked Then
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
            Else
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
            End If
            If Not IsNt(Parziale_cambiato) Then
                ExchangeRate.Text = FormatNumber(System.Math.Round(Parziale_Euro_Cambiato / Parziale_cambiato, 6), 6)
            End If
        End If

    End Sub
End Class
