' Computes how much euro value a transfer of a foreign-currency amount draws from earlier
' movements on the transfers account, taking the most recent dates first, and fills the form's
' NetTransferred, Lifo and ExchangeRate boxes. Calcola_Lifo reads currency, amount and date from
' form controls and converts the amount through Cambiutilizza.Cambio. It then either copies the
' amount directly (when C_ValutaSC is 1001) or queries partitadoppia over the ADODB connection cn.
' Query text is built in the shared TblInput field, results come back through the shared rrcd0
' recordset, and running totals live in form-level Parziale_ and Importo_ fields, so rrcd0 has to
' be closed between the two queries before it is reopened.
Imports ADODB
Partial Public Class TransfersProjToOng
    Inherits System.Windows.Forms.Form

    '-------da eliminare

#Region "lifo"


    ''' <summary>
    ''' Each guard below exits before any output box is written; focus moves back to the currency
    ''' combo or the date box, but not to the amount box.
    ''' </summary>
    Private Sub Calcola_Lifo()
        Dim Indice As Integer
        Dim L_Fifo As Decimal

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

        ' NetTransferred is filled before the branch because the 1001 branch divides by it; the
        ' value is the Cambio conversion rounded to 2 decimals.
        NetTransferred.Text = FormatNumber(Math.Round(Cambiutilizza.Cambio(DataCombo1.Text, AmountInCurrency.Text, Iddate.Text), 2), 2)
        Close_rrcd()

        ' For C_ValutaSC 1001 no query runs: the amount itself becomes the Lifo figure, and the
        ' rate is amount divided by NetTransferred, e.g. 500 over 400.00 gives 1.250000.
        If C_ValutaSC = 1001 Then
            Parziale_cambiato = AmountInCurrency.Text
            Parziale_Euro_Cambiato = AmountInCurrency.Text
            Lifo.Text = AmountInCurrency.Text

            ExchangeRate.Text = FormatNumber(Math.Round(AmountInCurrency.Text / NetTransferred.Text, 6), 6)

        Else
            ' The first query returns one ungrouped total of currency and euro balances
            ' (withdrawals minus deposits) for the transfers account, project and currency,
            ' optionally narrowed by competence site and administrative site.
            TblInput = " SELECT "
            TblInput = TblInput & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
            TblInput = TblInput & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
            TblInput = TblInput & vbCrLf & " FROM partitadoppia   "
            TblInput = TblInput & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
            TblInput = TblInput & vbCrLf & " where "
            ' Adding one day through DateSerial rolls over month ends (31 Jan becomes 1 Feb), and
            ' the strict "<" then includes every movement dated on Iddate itself.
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

            ' The NOT EXISTS subquery drops a transaction when another row with the same
            ' NumeroTransazione and idsede matches the account conditions appended below.
            TblInput = TblInput & vbCrLf & " and (   NOT EXISTS"
            TblInput = TblInput & vbCrLf & "         (   SELECT  IdConto FROM  Partitadoppia AS B"
            TblInput = TblInput & vbCrLf & "  WHERE"
            TblInput = TblInput & vbCrLf & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
            TblInput = TblInput & vbCrLf & "     and B.idsede = Partitadoppia.idsede)"

            ' Starting InStr at the current end of the text means "and (" is found only if one of
            ' the account blocks below has already added its own group, not the fixed "and ("
            ' already in the text.
            Indice = Len(TblInput)

            ' The first configured account opens " and (" and jumps past " or "; each later one
            ' finds that group and prefixes " or ", so with both DiffCambio accounts set the text
            ' reads "and ( b.idconto = A or b.idconto = P".
            If Not IsNothing.IsNt(Id_contoDiffCambioA) Then
                Dim IdFornitori2 As Integer
                IdFornitori2 = InStr(Indice, TblInput, "and (", vbBinaryCompare)
                If IdFornitori2 <> 0 Then
                Else
                    TblInput = TblInput & vbCrLf & " and ("
                    GoTo salta0
                End If
                TblInput = TblInput & vbCrLf & " or "
salta0:
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()

            End If

            If Not IsNothing.IsNt(Id_contoDiffCambioP) Then
                Dim IdFornitori2 As Integer
                IdFornitori2 = InStr(Indice, TblInput, "and (", vbBinaryCompare)
                If IdFornitori2 <> 0 Then
                Else
                    TblInput = TblInput & vbCrLf & " and ("
                    GoTo salta1
                End If
                TblInput = TblInput & vbCrLf & " or "
salta1:
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()

            End If

            If Not IsNothing.IsNt(Id_contoSpravvRischiCambioA) Then
                Dim IdFornitori2 As Integer
                IdFornitori2 = InStr(Indice, TblInput, "and (", vbBinaryCompare)
                If IdFornitori2 <> 0 Then
                Else
                    TblInput = TblInput & vbCrLf & " and ("
                    GoTo salta2
                End If
                TblInput = TblInput & vbCrLf & " or "
salta2:
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()

            End If

            If Not IsNothing.IsNt(Id_contoSpravvRischiCambioP) Then
                Dim IdFornitori2 As Integer
                IdFornitori2 = InStr(Indice, TblInput, "and (", vbBinaryCompare)
                If IdFornitori2 <> 0 Then
                Else
                    TblInput = TblInput & vbCrLf & " and ("
                    GoTo salta3
                End If
                TblInput = TblInput & vbCrLf & " or "
salta3:
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
            End If

            ' The extra ")" closes the account group only when one was opened; the following "))"
            ' closes the subquery and the outer "and (".
            Dim IdFornitori As Integer
            IdFornitori = InStr(Indice, TblInput, "and (", vbBinaryCompare)
            If IdFornitori > 0 Then
                TblInput = TblInput & ")"
            End If
            TblInput = TblInput & "))  "

            ' HAVING keeps the total row only when both the currency and the euro balance are
            ' positive.
            TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
            TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Importo_cambiato = AmountInCurrency.Text + 0
            ' L_Fifo holds the currency total, or zero when the HAVING filter removed the row.
            If Not rrcd0.EOF Then
                L_Fifo = rrcd0.Fields("grossbirr").Value
            Else
                L_Fifo = 0
            End If

            ' rrcd0 is closed here because an ADO recordset cannot be opened again while still
            ' open.
            rrcd0.Close()

            ' The second query repeats the same filters but groups by transaction date and orders
            ' newest first, which gives the loop below its last-in-first-out order.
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

            Indice = Len(TblInput)

            If Not IsNothing.IsNt(Id_contoDiffCambioA) Then
                Dim IdFornitori2 As Integer
                IdFornitori2 = InStr(Indice, TblInput, "and (", vbBinaryCompare)
                If IdFornitori2 <> 0 Then
                Else
                    TblInput = TblInput & vbCrLf & " and ("
                    GoTo salta4
                End If
                TblInput = TblInput & vbCrLf & " or "
salta4:
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()

            End If

            If Not IsNothing.IsNt(Id_contoDiffCambioP) Then
                Dim IdFornitori2 As Integer
                IdFornitori2 = InStr(Indice, TblInput, "and (", vbBinaryCompare)
                If IdFornitori2 <> 0 Then
                Else
                    TblInput = TblInput & vbCrLf & " and ("
                    GoTo salta5
                End If
                TblInput = TblInput & vbCrLf & " or "
salta5:
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()

            End If

            If Not IsNothing.IsNt(Id_contoSpravvRischiCambioA) Then
                Dim IdFornitori2 As Integer
                IdFornitori2 = InStr(Indice, TblInput, "and (", vbBinaryCompare)
                If IdFornitori2 <> 0 Then
                Else
                    TblInput = TblInput & vbCrLf & " and ("
                    GoTo salta6
                End If
                TblInput = TblInput & vbCrLf & " or "
salta6:
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()

            End If

            If Not IsNothing.IsNt(Id_contoSpravvRischiCambioP) Then
                Dim IdFornitori2 As Integer
                IdFornitori2 = InStr(Indice, TblInput, "and (", vbBinaryCompare)
                If IdFornitori2 <> 0 Then
                Else
                    TblInput = TblInput & vbCrLf & " and ("
                    GoTo salta7
                End If
                TblInput = TblInput & vbCrLf & " or "
salta7:
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()

            End If

            Dim IdFornitori1 As Integer
            IdFornitori1 = InStr(Indice, TblInput, "and (", vbBinaryCompare)
            If IdFornitori1 > 0 Then
                TblInput = TblInput & ")"
            End If
            TblInput = TblInput & "))  "
            TblInput = TblInput & vbCrLf & " group by datatransazione "
            TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
            TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"
            TblInput = TblInput & vbCrLf & " order by datatransazione desc"
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' With no qualifying dates, Importo_cambiato is zero, the loop does not run and Lifo
            ' shows 0.00.
            If Not rrcd0.EOF Then
                Importo_cambiato = AmountInCurrency.Text + 0
            Else
                Importo_cambiato = 0
            End If

            Euro_Cambiato = 0
            Parziale_cambiato = 0
            Parziale_Euro_Cambiato = 0

            ' Whole dates are consumed until the next one would overshoot the amount. For example,
            ' amount 1000 with dates giving 600/30 then 800/50: the first date adds 600 and 30;
            ' the second would reach 1400, so only its remaining 400 is priced at its own ratio.
            Do While Not rrcd0.EOF
                If (Parziale_cambiato + rrcd0.Fields("grossbirr").Value) < Importo_cambiato Then
                    Parziale_cambiato += rrcd0.Fields("grossbirr").Value
                    Parziale_Euro_Cambiato += rrcd0.Fields("NetTransferred").Value
                ElseIf (Parziale_cambiato + rrcd0.Fields("grossbirr").Value) = Importo_cambiato Then
                    Parziale_cambiato += rrcd0.Fields("grossbirr").Value
                    Parziale_Euro_Cambiato += rrcd0.Fields("NetTransferred").Value
                    Exit Do
                Else
                    ' The ratio is currency per euro for that one date, e.g. 800/50 = 16, so the
                    ' remaining 400 yields 25 euro and the total becomes 55; a date with a zero
                    ' euro sum cannot get here, since HAVING required it to be positive.
                    rapporto = 0
                    rapporto = Math.Round(rrcd0.Fields("grossbirr").Value / rrcd0.Fields("NetTransferred").Value, 12)
                    Parziale = Math.Round((Importo_cambiato - Parziale_cambiato) / rapporto, 2)
                    Parziale_cambiato = Importo_cambiato
                    Parziale_Euro_Cambiato += Math.Round(Parziale, 6)
                    Exit Do
                End If
                rrcd0.MoveNext()
            Loop
            ' If every row fits under the amount, the loop ends at EOF with Lifo equal to the euro
            ' sum of all available dates, even though that covers less than the requested amount.
            Importo_cambiato = AmountInCurrency.Text ' Valore originale
            Lifo.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
            ' Parziale_Euro_Cambiato is overwritten with the direct Cambio conversion, so
            ' ExchangeRate comes from that conversion and not from the LIFO euro figure just shown
            ' in Lifo.
            Parziale_Euro_Cambiato = Convert.ToDouble(Math.Round(Cambiutilizza.Cambio(DataCombo1.Text, AmountInCurrency.Text, Iddate.Text), 2))

            Parziale_cambiato = AmountInCurrency.Text ' Valore originale
            ' The rate is written only when IsNothing.IsNt returns False for the converted value;
            ' otherwise ExchangeRate keeps its previous text.
            If Not IsNothing.IsNt(Parziale_Euro_Cambiato) Then
                ExchangeRate.Text = FormatNumber(Math.Round(Parziale_cambiato / Parziale_Euro_Cambiato, 6), 6)
            End If

            ' Close_rrcd runs again after the second recordset, as it did after the first
            ' conversion step.
            Close_rrcd()

        End If

    End Sub

#End Region


End Class
