' A Windows form that values an amount in a foreign currency in euro and records how much was
' actually received in euro after the exchange. Calcola_Lifo validates the currency, amount and
' date, and puts the Cambio conversion into NetTransferred. It then fills Lifo and ExchangeRate,
' using the form's TblInput string, the rrcd0 recordset, the CN connection and the Parziale_*
' fields as shared scratch state. The handlers on CambiatiInforEuro read NetTransferred and
' grossbirr to derive DiffCambioCambiati and ExchangeRate_C, so they depend on those fields being
' filled first.
Partial Friend Class TransfersHQCambiaValutaIE
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' Set on Enter/Tab in CambiatiInforEuro to grossbirr divided by the euro received, as an
	''' unformatted full-precision ratio.
	''' </summary>
	Public WithEvents ExchangeRate_C As System.Windows.Forms.TextBox
	''' <summary>
	''' Euro actually obtained for grossbirr; DiffCambioCambiati is derived from it.
	''' </summary>
	Public WithEvents CambiatiInforEuro As System.Windows.Forms.TextBox
	''' <summary>
	''' NetTransferred minus CambiatiInforEuro, rounded to 2 decimals; e.g. 100.00 - 98.50 gives
	''' 1.50.
	''' </summary>
	Public WithEvents DiffCambioCambiati As System.Windows.Forms.TextBox
	''' <summary>
	''' Receives focus once a valid euro amount has been confirmed in CambiatiInforEuro.
	''' </summary>
	Public WithEvents Bankcharges As System.Windows.Forms.TextBox
    
    ''' <summary>
    ''' Values AmountInCurrency in euro. It writes the Cambio conversion to NetTransferred and a
    ''' last-in-first-out valuation, taken from earlier positive transfer balances newest day first,
    ''' to Lifo. It sets ExchangeRate from the amount and the Cambio value.
    ''' </summary>
    Private Sub Calcola_Lifo()
        Dim Netto_Trasferito As Double
        Dim lunghezza As Integer
        Dim GrossBirrTotale As Decimal

        ' Each failed precondition returns without touching the output fields; a missing currency
        ' or bad date also moves focus to the field to fix.
        If IsNt(C_ValutaSC) Then
            DataCombo1.Focus()
            Exit Sub
        End If
        If IsNt(AmountInCurrency.Text) Then Exit Sub
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If

        With DataCombo1
            ' CDbl raises on non-numeric text; only emptiness is checked above.
            Netto_Trasferito = Cambio(.Text, CDbl(AmountInCurrency.Text), Iddate.Text)
        End With
        NetTransferred.Text = FormatNumber(Netto_Trasferito, 2)


        ' Closes rrcd0 before it is reopened below, because an ADO recordset cannot be opened
        ' while still open.
        Call Close_rrcd()
        ' lifo forward basato sulla data
        If C_ValutaSC = 1001 Then
            ' For currency id 1001 no ledger lookup is done: the LIFO value is the amount itself,
            ' and the rate is amount divided by the converted value.
            Parziale_cambiato = CDbl(AmountInCurrency.Text)
            Parziale_Euro_Cambiato = CDbl(AmountInCurrency.Text)

            Lifo.Text = AmountInCurrency.Text
            ' Reads NetTransferred back after formatting, so the rate uses the 2-decimal rounded
            ' value; a zero there makes the division fail.
            ExchangeRate.Text = FormatNumber(Math.Round(CDbl(AmountInCurrency.Text) / CDbl(NetTransferred.Text), 6), 6)

        Else
            ' cerca data dell'ultimo movimento
            TblInput = " SELECT "
            ' First query: net withdrawals minus deposits of this currency on the transfers
            ' account up to Iddate, in currency and in euro, filtered by the optional sede fields,
            ' project and currency.
            TblInput = TblInput & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, " ' valore della valuta diverso da 1001
            TblInput = TblInput & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
            TblInput = TblInput & vbCrLf & " FROM partitadoppia   "
            TblInput = TblInput & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
            TblInput = TblInput & vbCrLf & " where "
            ' The next day is used with "<" so the whole of Iddate is included; DateSerial rolls
            ' day overflow over, e.g. 31 Jan + 1 gives 1 Feb.
            DComodo = DateSerial(Year(CDate(Iddate.Text)), Month(CDate(Iddate.Text)), Day(CDate(Iddate.Text)) + 1)
            TblInput = TblInput & vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"
            TblInput = TblInput & vbCrLf & " and idconto = " & F_ContoTransfers()
            If Not IsNt(C_SedeC) Then TblInput = TblInput & vbCrLf & " and idsedecompetenza = " & C_SedeC
            If UsaSedeAmm Then
                If Not IsNt(C_SedeAmm) Then TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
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

            ' lunghezza marks the end of the fixed text. Because InStr starts searching there, the
            ' "and (" already inside the NOT EXISTS line is never found, and only a group opened
            ' below counts.
            lunghezza = Len(TblInput)
            If Not IsNt(Id_contoDiffCambioA()) Then
                ' The first configured account opens "and (" and each later one is joined with
                ' "or". The NOT EXISTS therefore drops transactions that post, under the same
                ' number and sede, to any of the exchange-difference or exchange-risk accounts.
                If InStr(lunghezza, TblInput, "and (") = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
            End If

            If Not IsNt(Id_contoDiffCambioP()) Then
                If InStr(lunghezza, TblInput, "and (") = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
            End If


            If Not IsNt(Id_contoSpravvRischiCambioA()) Then
                If InStr(lunghezza, TblInput, "and (") = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
            End If
            If Not IsNt(Id_contoSpravvRischiCambioP()) Then
                If InStr(lunghezza, TblInput, "and (") = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
            End If

            ' Closes the account group only if one was opened, keeping the brackets balanced.
            If InStr(lunghezza, TblInput, "and (") > 0 Then
                TblInput = TblInput & ")"
            End If

            ' Closes the subquery and the bracket opened by "and (   NOT EXISTS".
            TblInput = TblInput & "))  "
            ' HAVING keeps the result only when both totals are positive, so EOF means no positive
            ' balance.
            TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
            TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"
            rrcd0.Open(TblInput, CN, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Importo_cambiato = CDbl(AmountInCurrency.Text) + 0
            If Not rrcd0.EOF Then
                ' GrossBirrTotale falls back to 0 when the HAVING filters out every row.
                GrossBirrTotale = rrcd0.Fields("grossbirr").Value
            Else
                GrossBirrTotale = 0
            End If
            rrcd0.Close()

            'cerco l' ultima in ordine di tempo con 
            TblInput = " SELECT "
            ' Second query: same filters, but grouped per transaction date and newest first, so
            ' the loop consumes the most recent balances first.
            TblInput = TblInput & vbCrLf & " datatransazione, "
            TblInput = TblInput & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, " ' valore della valuta diverso da 1001
            TblInput = TblInput & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
            TblInput = TblInput & vbCrLf & " FROM partitadoppia   "
            TblInput = TblInput & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
            TblInput = TblInput & vbCrLf & " where "
            DComodo = DateSerial(Year(CDate(Iddate.Text)), Month(CDate(Iddate.Text)), Day(CDate(Iddate.Text)) + 1)
            TblInput = TblInput & vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"
            TblInput = TblInput & vbCrLf & " and idconto = " & F_ContoTransfers()
            If Not IsNt(C_SedeC) Then TblInput = TblInput & vbCrLf & " and idsedecompetenza = " & C_SedeC
            If UsaSedeAmm Then
                If Not IsNt(C_SedeAmm) Then TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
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

            lunghezza = Len(TblInput)
            If Not IsNt(Id_contoDiffCambioA()) Then
                If InStr(lunghezza, TblInput, "and (") = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
            End If

            If Not IsNt(Id_contoDiffCambioP()) Then
                If InStr(lunghezza, TblInput, "and (") = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
            End If


            If Not IsNt(Id_contoSpravvRischiCambioA()) Then
                If InStr(lunghezza, TblInput, "and (") = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
            End If
            If Not IsNt(Id_contoSpravvRischiCambioP()) Then
                If InStr(lunghezza, TblInput, "and (") = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
            End If

            If InStr(lunghezza, TblInput, "and (") > 0 Then
                TblInput = TblInput & ")"
            End If

            TblInput = TblInput & "))  "
            TblInput = TblInput & vbCrLf & " group by datatransazione "
            TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
            TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"
            TblInput = TblInput & vbCrLf & " order by datatransazione desc"
            rrcd0.Open(TblInput, CN, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' With no qualifying dates the target becomes 0, the loop does not run, and Lifo shows
            ' 0.00.
            If Not rrcd0.EOF Then
                Importo_cambiato = CDbl(AmountInCurrency.Text) + 0
            Else
                Importo_cambiato = 0
            End If
            Euro_Cambiato = 0
            Parziale_cambiato = 0
            Parziale_Euro_Cambiato = 0
            ' Accumulates currency and euro per date until the amount is covered. Example: amount
            ' 1000, newest day 600/20 euro, next day 800/25 euro. 600 < 1000 is taken whole; 1400
            ' > 1000 gives a ratio of 32 and 400 / 32 = 12.5, so 32.5 euro in total.
            Do While Not rrcd0.EOF

                If Parziale_cambiato + rrcd0.Fields("grossbirr").Value < Importo_cambiato Then
                    Parziale_cambiato = Parziale_cambiato + rrcd0.Fields("grossbirr").Value
                    Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + rrcd0.Fields("NetTransferred").Value
                ElseIf Parziale_cambiato + rrcd0.Fields("grossbirr").Value = Importo_cambiato Then
                    ' An exact match takes the whole day and stops with no proration.
                    Parziale_cambiato = Parziale_cambiato + rrcd0.Fields("grossbirr").Value
                    Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + rrcd0.Fields("NetTransferred").Value
                    Exit Do
                Else
                    rapporto = 0
                    ' The ratio is currency per euro on that day; the HAVING keeps the euro sum
                    ' above zero, so the division has a non-zero divisor.
                    rapporto = Math.Round(rrcd0.Fields("grossbirr").Value / rrcd0.Fields("NetTransferred").Value, 12)
                    ' Only the uncovered remainder is converted at that day's ratio, rounded to
                    ' cents.
                    Parziale = Math.Round((Importo_cambiato - Parziale_cambiato) / rapporto, 2)
                    Parziale_cambiato = Importo_cambiato

                    Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + Math.Round(Parziale, 6)
                    Exit Do
                End If
                rrcd0.MoveNext()
            Loop
            ' Restores the requested amount after the loop, including when it was zeroed for an
            ' empty result.
            Importo_cambiato = CDbl(AmountInCurrency.Text)
            ' Lifo keeps the accumulated LIFO euro value, which is computed before
            ' Parziale_Euro_Cambiato is reused below.
            Lifo.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
            With CType(Me, TransfersHQCambiaValutaIE)
                ' Parziale_Euro_Cambiato is replaced with the rounded Cambio conversion, so
                ' ExchangeRate reflects Cambio and not the LIFO value.
                .Parziale_Euro_Cambiato = Math.Round(Cambio(DataCombo1.Text, CDbl(AmountInCurrency.Text), Iddate.Text), 2)
            End With
            Parziale_cambiato = CDbl(AmountInCurrency.Text)
            ' The rate is written only when IsNt does not report the euro value as empty;
            ' otherwise ExchangeRate keeps its previous text.
            If Not IsNt(Parziale_Euro_Cambiato) Then
                ExchangeRate.Text = FormatNumber(Math.Round(Parziale_cambiato / Parziale_Euro_Cambiato, 6), 6)
            End If
            Call Close_rrcd()

        End If
    End Sub


    ''' <summary>
    ''' On entering the euro field, pre-fills it with a suggested value and the resulting
    ''' difference. The selling currency must be chosen, and must not still be the "Seleziona"
    ''' placeholder, and grossbirr must be filled first.
    ''' </summary>
    Private Sub CambiatiInforEuro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CambiatiInforEuro.Enter
        If IsNt(DataCombo2.Text) Then
            DataCombo2.Focus()
            Exit Sub
        End If
        If DataCombo2.Text = "Seleziona" Then
            DataCombo2.Focus()
            Exit Sub
        End If
        If IsNt(grossbirr.Text) Then
            grossbirr.Focus()
            Exit Sub
        End If
        ' From here a failed exchange conversion returns to the gross amount field; any other
        ' conversion or formatting error is ignored and the remaining lines still run, so fields
        ' can keep their previous values.
        On Error Resume Next
        Dim cambio1 As Double

        Dim cmb As ComboBox
        ' When Check1 is checked, the suggestion converts grossbirr with the DataCombo2 currency
        ' at Iddate; otherwise it copies NetTransferred.
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            With DataCombo2
                cmb = DataCombo2
                cambio1 = Cambio(cmb.Text, CDbl(grossbirr.Text), Iddate.Text)
                If Err.Number <> 0 Then
                    grossbirr.Focus()
                    Exit Sub
                End If
            End With
            CambiatiInforEuro.Text = FormatNumber(Math.Round(cambio1, 2), 2)
        Else
            CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
        End If

        ' Recomputed here so the difference matches the suggested value before the user edits it.
        DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)

        With CambiatiInforEuro
            ' Selects the whole text so typing replaces the suggestion.
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' On Enter or Tab, confirms the typed euro amount, formats it, and recomputes the difference
    ''' and ExchangeRate_C before moving on to Bankcharges.
    ''' </summary>
    Private Sub CambiatiInforEuro_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CambiatiInforEuro.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(CambiatiInforEuro.Text) Then
                If Not IsNt(CambiatiInforEuro.Text) Then
                    Dim Valore As String = CambiatiInforEuro.Text
                    ' ControllaVirgola is given the raw text before FormatNumber turns it into a
                    ' 2-decimal string.
                    ControllaVirgola(Valore)
                    CambiatiInforEuro.Text = FormatNumber(Valore, 2)
                    If Not IsDate(Iddate.Text) Then
                        Iddate.Focus()
                    Else
                        If Not IsNt(CambiatiInforEuro.Text) Then
                            DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)

                            If Not IsNt(CambiatiInforEuro.Text) Then
                                ' Uses grossbirr over the typed euro amount; a zero euro amount or
                                ' a non-numeric grossbirr fails here.
                                ExchangeRate_C.Text = (CDbl(grossbirr.Text) + 0) / (CDbl(CambiatiInforEuro.Text) + 0)
                            Else
                                ExchangeRate_C.Text = FormatNumber(1, 6)
                            End If
                            Bankcharges.Focus()
                        Else
                            Iddate.Focus()
                        End If
                    End If
                Else
                    CambiatiInforEuro.Focus()
                End If
            Else

                ' Non-numeric input is selected in full and focus stays, so the user must retype
                ' it.
                With CambiatiInforEuro
                    .Select(0, Len(.Text))
                End With

                CambiatiInforEuro.Focus()
            End If
        End If
        ' Writes the key back unchanged; the key is marked handled only when its code is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Selects all existing text on entry so a new amount overwrites the old one.
    ''' </summary>
    Private Sub AmountInCurrency_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AmountInCurrency.Enter
        With AmountInCurrency
            .Select(0, Len(.Text))
        End With
    End Sub


End Class
