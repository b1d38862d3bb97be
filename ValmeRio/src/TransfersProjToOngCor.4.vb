' Values a currency amount entered on the form in two ways and writes the results into the form's
' text boxes and shared fields. Calcola_LifoUIC first converts the amount with
' CambiUtilizza.CambioUIC at the entered date. It then reads past postings on the transfers
' account from partitadoppia, through the connection cn and the shared recordset rrcd0, and
' consumes them newest date first until the amount is covered. The LIFO total goes to Lifo, while
' the shared partial fields end up holding the CambioUIC result. Close_rrcd is called before the
' first query and again at the end.
Partial Class TransfersProjToOngCor
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Each guard returns without changing any output. A missing currency or an invalid date also
    ''' moves focus to the control that needs fixing, while an empty amount just returns.
    ''' </summary>
    Private Sub Calcola_LifoUIC()

        If IsNothing.IsNt(C_ValutaSC) Then
            DataCombo1.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(AmountInCurrency.Text) Then
            Exit Sub
        End If
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If

        ' This converted value, rounded to 2 decimals, is the divisor of the exchange-rate ratio
        ' below.
        NetTransferred.Text = FormatNumber(Math.Round(CambiUtilizza.CambioUIC((DataCombo1.Text), (AmountInCurrency.Text), Iddate.Text), 2), 2)
        Close_rrcd()
        ' For currency id 1001 the amount is copied unchanged into both partial fields and Lifo,
        ' and the method returns here. No query runs, and ExchangeRate keeps whatever it held
        ' before.
        If C_ValutaSC = 1001 Then
            Parziale_cambiato = AmountInCurrency.Text
            Parziale_Euro_Cambiato = AmountInCurrency.Text
            Lifo.Text = AmountInCurrency.Text

            Exit Sub
        End If
        ' The rate is currency units per converted unit, kept to 6 decimals: an amount of 1000
        ' with NetTransferred 50 shows 20.000000. The same rate is computed again after the loop.
        If Not IsNothing.IsNt(AmountInCurrency.Text) And Not IsNothing.IsNt(NetTransferred.Text) Then
            Dim RapportoCambio As Double = AmountInCurrency.Text / NetTransferred.Text
            ExchangeRate.Text = FormatNumber(Math.Round(RapportoCambio, 6), 6)
        Else
            ExchangeRate.Text = FormatNumber(0, 6)
        End If


        TblInput = " SELECT "
        TblInput = TblInput & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
        TblInput = TblInput & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"

        TblInput = TblInput & vbCrLf & " FROM partitadoppia   "
        TblInput = TblInput & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
        TblInput = TblInput & vbCrLf & " where "
        ' DateSerial with Day + 1 rolls over month and year ends (31 Dec becomes 1 Jan of the next
        ' year). The strict "<" therefore keeps every posting on the entered date, whatever its
        ' time part.
        DComodo = DateSerial(Year(Iddate.Text), Month(Iddate.Text), Day(Iddate.Text) + 1)
        TblInput = TblInput & vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"
        ' Only rows on the transfers account count. The idsedecompetenza and idsedeamm filters
        ' below are added only when their values are set, and the latter only when UsaSedeAmm is
        ' true.
        TblInput = TblInput & vbCrLf & " and idconto = " & F_ContoTransfers()


        If Not IsNothing.IsNt(C_SedeC) Then
            TblInput = TblInput & vbCrLf & " and idsedecompetenza = " & C_SedeC
        End If
        If UsaSedeAmm() Then
            If Not IsNothing.IsNt(C_SedeAmm) Then
                TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If
        End If
        TblInput = TblInput & vbCrLf & " and "

        TblInput = TblInput & vbCrLf & " idprogettorendiconto = " & C_ProgettoRendiconto
        TblInput = TblInput & vbCrLf & " and  "
        TblInput = TblInput & vbCrLf & " idValuta = " & C_ValutaSC
        ' The NOT EXISTS subquery drops each posting whose transaction, matched on
        ' NumeroTransazione and idsede, also has a line on one of the accounts returned by the
        ' Id_conto functions appended below.
        TblInput = TblInput & vbCrLf & " and (   NOT EXISTS"
        TblInput = TblInput & vbCrLf & "         (   SELECT  IdConto FROM  Partitadoppia AS B"
        TblInput = TblInput & vbCrLf & "  WHERE"
        TblInput = TblInput & vbCrLf & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
        TblInput = TblInput & vbCrLf & "     and B.idsede = Partitadoppia.idsede)"
        ' conta marks the current end of the text, so InStr starting there finds only an "and ("
        ' appended after it, never the one opening the NOT EXISTS. The first configured account
        ' therefore opens " and (", and each later one is joined with " or ". With two accounts
        ' the tail reads "and ( b.idconto = x or b.idconto = y)".
        Dim conta As Integer = Len(TblInput)
        If Not IsNothing.IsNt(Id_contoDiffCambioA()) Then
            Dim Posizione As Integer = InStr(conta, TblInput, "and (", CompareMethod.Binary)
            If Posizione = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
        End If
        If Not IsNothing.IsNt(Id_contoDiffCambioP()) Then
            Dim Posizione As Integer = InStr(conta, TblInput, "and (", CompareMethod.Binary)
            If Posizione = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
        End If
        If Not IsNothing.IsNt(Id_contoSpravvRischiCambioA()) Then
            Dim Posizione As Integer = InStr(conta, TblInput, "and (", CompareMethod.Binary)
            If Posizione = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
        End If
        If Not IsNothing.IsNt(Id_contoSpravvRischiCambioP()) Then
            Dim Posizione As Integer = InStr(conta, TblInput, "and (", CompareMethod.Binary)
            If Posizione = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
        End If
        ' The closing parenthesis is added only if an account group was opened. The "))" that
        ' follows closes the subquery and the bracket opened by "and (   NOT EXISTS".
        Dim Posizione1 As Integer = InStr(conta, TblInput, "and (", CompareMethod.Binary)
        If Posizione1 > 0 Then
            TblInput = TblInput & ")"
        End If
        TblInput = TblInput & "))  "
        ' With no GROUP BY the query yields a single total row. HAVING discards that row unless
        ' both net sums are positive, so EOF here means there is no positive balance.
        TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
        TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"


        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Importo_cambiato = AmountInCurrency.Text + 0
        Dim grossbirr As Decimal

        If Not rrcd0.EOF Then
            grossbirr = rrcd0("grossbirr").Value
        Else
            grossbirr = 0

        End If
        rrcd0.Close()


        ' This query uses the same filters as the first, but groups the totals per transaction
        ' date and orders them newest first, so the loop below consumes the most recent transfers
        ' first.
        TblInput = " SELECT "
        TblInput = TblInput & vbCrLf & " datatransazione, "
        TblInput = TblInput & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
        TblInput = TblInput & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"

        TblInput = TblInput & vbCrLf & " FROM partitadoppia   "
        TblInput = TblInput & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
        TblInput = TblInput & vbCrLf & " where "
        DComodo = DateSerial(Year(Iddate.Text), Month(Iddate.Text), Day(Iddate.Text) + 1)
        TblInput = TblInput & vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"
        TblInput = TblInput & vbCrLf & " and idconto = " & F_ContoTransfers()


        If Not IsNothing.IsNt(C_SedeC) Then
            TblInput = TblInput & vbCrLf & " and idsedecompetenza = " & C_SedeC
        End If
        If UsaSedeAmm() Then
            If Not IsNothing.IsNt(C_SedeAmm) Then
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
        conta = Len(TblInput)
        If Not IsNothing.IsNt(Id_contoDiffCambioA()) Then
            Dim Posizione As Integer = InStr(conta, TblInput, "and (", CompareMethod.Binary)
            If Posizione = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
        End If
        If Not IsNothing.IsNt(Id_contoDiffCambioP()) Then
            Dim Posizione As Integer = InStr(conta, TblInput, "and (", CompareMethod.Binary)
            If Posizione = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
        End If
        If Not IsNothing.IsNt(Id_contoSpravvRischiCambioA()) Then
            Dim Posizione As Integer = InStr(conta, TblInput, "and (", CompareMethod.Binary)
            If Posizione = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
        End If
        If Not IsNothing.IsNt(Id_contoSpravvRischiCambioP()) Then
            Dim Posizione As Integer = InStr(conta, TblInput, "and (", CompareMethod.Binary)
            If Posizione = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
        End If
        Posizione1 = InStr(conta, TblInput, "and (", CompareMethod.Binary)
        If Posizione1 > 0 Then
            TblInput = TblInput & ")"
        End If
        TblInput = TblInput & "))  "

        TblInput = TblInput & vbCrLf & " group by datatransazione "
        TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
        TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"
        TblInput = TblInput & vbCrLf & " order by datatransazione desc"


        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' When no date qualifies, the target becomes 0, the loop never runs and Lifo shows 0.00.
        If Not rrcd0.EOF Then
            Importo_cambiato = AmountInCurrency.Text + 0
        Else
            Importo_cambiato = 0
        End If
        Euro_Cambiato = 0
        Parziale_cambiato = 0
        Parziale_Euro_Cambiato = 0
        ' A row's full sums are added while the total stays below the target, and the row that
        ' reaches or crosses the target ends the loop. If the rows run out first, Lifo shows the
        ' summed netTransferred of all of them.
        Do While Not rrcd0.EOF

            If Parziale_cambiato + rrcd0("grossbirr").Value < Importo_cambiato Then
                Parziale_cambiato += rrcd0("grossbirr").Value
                Parziale_Euro_Cambiato += rrcd0("NetTransferred").Value
            Else
                If Parziale_cambiato + rrcd0("grossbirr").Value = Importo_cambiato Then
                    Parziale_cambiato += rrcd0("grossbirr").Value
                    Parziale_Euro_Cambiato += rrcd0("NetTransferred").Value
                    Exit Do
                End If
                rapporto = 0
                ' HAVING keeps both sums of every row positive, so this division and the one below
                ' are never by zero. rapporto is that date's currency per converted unit, kept to
                ' 12 decimals.
                rapporto = Math.Round(rrcd0("grossbirr").Value / rrcd0("NetTransferred").Value, 12)

                ' Only the uncovered remainder is valued at this date's ratio. Example: the target
                ' is 1000, the newest date has 600 and 30, and the next date has 800 and 50. After
                ' the first row the partials are 600 and 30. The second row would pass 1000, so
                ' rapporto = 16, Parziale = 400 / 16 = 25, and the total becomes 55, shown in Lifo
                ' as 55.00.
                Parziale = Math.Round((Importo_cambiato - Parziale_cambiato) / rapporto, 2)
                Parziale_cambiato = Importo_cambiato
                Parziale_Euro_Cambiato += Math.Round(Parziale, 6)

                Exit Do

            End If
            rrcd0.MoveNext()
        Loop
        ' Once Lifo is written, the shared fields are reset. Importo_cambiato and
        ' Parziale_cambiato go back to the entered amount and Parziale_Euro_Cambiato to the
        ' CambioUIC conversion, so the LIFO partials survive only in Lifo's text.
        Importo_cambiato = AmountInCurrency.Text
        Lifo.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
        Parziale_Euro_Cambiato = Math.Round(CambiUtilizza.CambioUIC((DataCombo1.Text), (AmountInCurrency.Text), Iddate.Text), 2)
        Parziale_cambiato = AmountInCurrency.Text
        If Not IsNothing.IsNt(AmountInCurrency.Text) And Not IsNothing.IsNt(NetTransferred.Text) Then
            Dim RapportoCambio As Double = AmountInCurrency.Text / NetTransferred.Text
            ExchangeRate.Text = FormatNumber(Math.Round(RapportoCambio, 6), 6)
        Else
            ExchangeRate.Text = FormatNumber(0, 6)
        End If
        ' Releases the recordset opened by the second query.
        Close_rrcd()


    End Sub
End Class
