' Works out how much of the selected currency can be exchanged from the transfers account up to
' the entered date, with its euro value and rate, and writes the results into the form's text
' boxes. Calcola_Tasso first sums the account's movements for the chosen currency, project and
' sites, leaving out transactions that also post to the configured exchange-difference and
' exchange-risk accounts, and caps the typed amount at that balance. For currency codes above 1001
' it then reruns the query grouped by day and walks the days from newest to oldest, pricing the
' amount at each day's own rate. For other codes the euro value is set equal to the typed amount.
' The query text, date and running totals are members rather than locals, so they keep their
' values from the last run.
Partial Friend Class TransfersHQCambiaValutaIE
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Needs a currency, an amount and a valid date. Each missing input ends the method early, and
	''' focus moves to the currency or date field when one of those is missing.
	''' </summary>
	Private Sub Calcola_Tasso()
		Dim Lp As Integer
		Dim GiacenzaVera As Decimal

		If IsNt(C_ValutaSC) Then
			DataCombo1.Focus()
			Exit Sub
		End If
		If IsNt(AmountInCurrency.Text) Then Exit Sub
		If Not IsDate(Iddate.Text) Then
			Iddate.Focus()
			Exit Sub
		End If

		' Closes the shared recordset before rrcd0 is reopened with the new query.
		Call Close_rrcd()
		TblInput = " SELECT "
		TblInput &= vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
		TblInput &= vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
		TblInput &= vbCrLf & " FROM partitadoppia   "
		TblInput &= vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
		TblInput &= vbCrLf & " where "

		' Adding one to the day part gives the next calendar day, so "< next day" includes every
		' transaction on the entered date; for example, 31 Jan gives DateSerial(y, 1, 32), which
		' rolls over to 1 Feb.
		DComodo = DateSerial(Year(CDate(Iddate.Text)), Month(CDate(Iddate.Text)), Day(CDate(Iddate.Text)) + 1)
		TblInput &= vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"

		TblInput &= vbCrLf & " and idconto = " & F_ContoTransfers()
		If Not IsNt(C_SedeC) Then TblInput = TblInput & vbCrLf & " and idsedecompetenza = " & C_SedeC
		If UsaSedeAmm() Then
			If Not IsNt(C_SedeAmm) Then TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
		Else

		End If
		TblInput &= vbCrLf & " and "
		TblInput &= vbCrLf & " idprogettorendiconto = " & C_ProgettoRendiconto
		TblInput &= vbCrLf & " and  "
		TblInput &= vbCrLf & " idValuta = " & C_ValutaSC
		' The NOT EXISTS subquery matches other lines with the same transaction number and site.
		' The account conditions appended below narrow it, so transactions touching those accounts
		' are excluded.
		TblInput &= vbCrLf & " and (   NOT EXISTS"
		TblInput &= vbCrLf & "         (   SELECT  IdConto FROM  Partitadoppia AS B"
		TblInput &= vbCrLf & "  WHERE"
		TblInput &= vbCrLf & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
		TblInput &= vbCrLf & "     and B.idsede = Partitadoppia.idsede)"
		' Lp marks the end of the fixed text, so InStr only finds an "and (" appended after it.
		' The first configured account opens the group and each later one joins it with " or ".
		Lp = Len(TblInput)
		If Not IsNt(Id_contoDiffCambioA) Then
			If InStr(Lp, TblInput, "and (", vbBinaryCompare) Then
				TblInput &= vbCrLf & " or "
            Else
                TblInput &= vbCrLf & " and ("
            End If

            TblInput &= vbCrLf & " b.idconto = " & Id_contoDiffCambioA()

        End If
		If Not IsNt(Id_contoDiffCambioP) Then
			If InStr(Lp, TblInput, "and (", vbBinaryCompare) Then
				TblInput &= vbCrLf & " or "
            Else
                TblInput &= vbCrLf & " and ("
            End If

            TblInput &= vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
        End If

        If Not IsNt(Id_contoSpravvRischiCambioA) Then
            If InStr(Lp, TblInput, "and (", vbBinaryCompare) Then
                TblInput &= vbCrLf & " or "
            Else
                TblInput &= vbCrLf & " and ("
            End If

            TblInput &= vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
        End If
        If Not IsNt(Id_contoSpravvRischiCambioP) Then
            If InStr(Lp, TblInput, "and (", vbBinaryCompare) Then
                TblInput &= vbCrLf & " or "
            Else
                TblInput &= vbCrLf & " and ("
            End If

            TblInput &= vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
        End If

        ' Closes the account group only if one was opened. With no accounts configured, the
        ' subquery keeps only the transaction and site match.
        If InStr(Lp, TblInput, "and (", vbBinaryCompare) > 0 Then
			TblInput = TblInput & ")"
		End If


		' These two parentheses close the NOT EXISTS subquery and the "and (" written before it.
		TblInput = TblInput & "))  "
		' Both sums must be positive, so a zero or negative balance returns no row, which the code
		' below treats as a balance of 0.
		TblInput &= vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
		TblInput &= vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"

		' Opens on the shared connection cn with ADO cursor type 1 (keyset) and lock type 2
		' (pessimistic).
		rrcd0.Open(TblInput, cn, 1, 2)
		Importo_cambiato = CDbl(AmountInCurrency.Text) + 0


		If Not rrcd0.EOF Then
			' Currency 1001 takes the euro column as the balance; any other currency takes the
			' currency column.
			If C_ValutaSC = 1001 Then
				GiacenzaVera = CDec(rrcd0.Fields("NetTransferred").Value)
			Else
                GiacenzaVera = CDec(rrcd0.Fields("grossbirr").Value)
            End If
		Else : GiacenzaVera = 0
		End If

        If Not IsNt(GiacenzaVera) Then

			' A negative balance closes the recordset and stops without changing any field.
			If GiacenzaVera < 0 Then

				Call Close_rrcd()
				Exit Sub
			End If

            ' When the request exceeds the balance, the amount box is cut back to the balance; for
            ' example, 1500 typed against 1200 available shows 1200 to two decimals.
            If GiacenzaVera < Importo_cambiato Then
				AmountInCurrency.Text = FormatNumber(GiacenzaVera, 2)
				If Check1.CheckState = 1 Then
					CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
					DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
				Else
					CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
					DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
					CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
					DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
				End If
            Else

            End If
        End If
		rrcd0.Close()

		' Only codes above 1001 get per-day pricing; the else branch sets the euro value to the
		' typed amount.
		If C_ValutaSC > 1001 Then
			TblInput = " SELECT "
			TblInput = TblInput & vbCrLf & " datatransazione, "
			TblInput = TblInput & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
			TblInput = TblInput & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
			TblInput = TblInput & vbCrLf & " FROM partitadoppia   "
			TblInput &= vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
			TblInput = TblInput & vbCrLf & " where "
			DComodo = DateSerial(Year(CDate(Iddate.Text)), Month(CDate(Iddate.Text)), Day(CDate(Iddate.Text)) + 1)
			TblInput = TblInput & vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"
			TblInput = TblInput & vbCrLf & " and idconto = " & F_ContoTransfers()
			If Not IsNt(C_SedeC) Then TblInput = TblInput & vbCrLf & " and idsedecompetenza = " & C_SedeC
			If UsaSedeAmm() Then
				If Not IsNt(C_SedeAmm) Then TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
			Else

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
			Lp = Len(TblInput)
            If Not IsNt(Id_contoDiffCambioA) Then
				If InStr(Lp, TblInput, "and (", vbBinaryCompare) Then
					TblInput = TblInput & vbCrLf & " or "
                Else
                    TblInput = TblInput & vbCrLf & " and ("
                End If

                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()

            End If
            If Not IsNt(Id_contoDiffCambioP) Then
				If InStr(Lp, TblInput, "and (", vbBinaryCompare) Then
					TblInput = TblInput & vbCrLf & " or "
                Else
                    TblInput = TblInput & vbCrLf & " and ("
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
            End If
            If Not IsNt(Id_contoSpravvRischiCambioA) Then
				If InStr(Lp, TblInput, "and (", vbBinaryCompare) Then
					TblInput = TblInput & vbCrLf & " or "
                Else
                    TblInput = TblInput & vbCrLf & " and ("
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
            End If
            If Not IsNt(Id_contoSpravvRischiCambioP) Then
				If InStr(Lp, TblInput, "and (", vbBinaryCompare) Then
					TblInput = TblInput & vbCrLf & " or "
                Else
                    TblInput = TblInput & vbCrLf & " and ("
                End If

                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()

            End If
            If InStr(Lp, TblInput, "and (", vbBinaryCompare) > 0 Then
				TblInput = TblInput & ")"
			End If

			TblInput = TblInput & "))  "
			' Grouping by date and sorting newest first gives one row per day, so the loop below
			' uses the most recent positive days first.
			TblInput = TblInput & vbCrLf & " group by datatransazione "
			TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
			TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"
			TblInput = TblInput & vbCrLf & " order by datatransazione desc"
			rrcd0.Open(TblInput, cn, 1, 2)
			' Reads the amount again after any cap above. With no rows the target is 0, the loop
			' does nothing and all totals stay 0.
			If Not rrcd0.EOF Then
				Importo_cambiato = CDbl(AmountInCurrency.Text) + 0
			Else : Importo_cambiato = 0
			End If
            Euro_Cambiato = 0
            Parziale_cambiato = 0
            Parziale_Euro_Cambiato = 0

            ' Worked example: the target is 1000, the newest day has 600 currency for 30 euro and
            ' the next day 800 for 40. The first day fits whole (600 and 30 euro). The second
            ' would overshoot, so rapporto = 800/40 = 20, the remaining 400 costs 400/20 = 20
            ' euro, and the totals end at 1000 and 50.
            While Not rrcd0.EOF

                ' A day that still leaves the total below the target is taken whole and the walk
                ' continues.
                If Parziale_cambiato + rrcd0.Fields("grossbirr").Value < Importo_cambiato Then
					Parziale_cambiato += rrcd0.Fields("grossbirr").Value
					Parziale_Euro_Cambiato += rrcd0.Fields("NetTransferred").Value
				ElseIf Parziale_cambiato + rrcd0.Fields("grossbirr").Value = Importo_cambiato Then
					Parziale_cambiato += rrcd0.Fields("grossbirr").Value
					Parziale_Euro_Cambiato += rrcd0.Fields("NetTransferred").Value
					Exit While
                Else
					' A day that would overshoot is taken only in part, at that day's
					' currency-per-euro ratio, and the currency total is then set exactly to the
					' target.
					rapporto = 0
					rapporto = Math.Round(rrcd0.Fields("grossbirr").Value / rrcd0.Fields("NetTransferred").Value, 12)
					'  Quanti euro ho cambiato con lo stesso tasso ?
					Parziale = Math.Round((Importo_cambiato - Parziale_cambiato) / rapporto, 2)
					Parziale_cambiato = Importo_cambiato
					Parziale_Euro_Cambiato += Math.Round(Parziale, 6)
					Exit While
				End If
				rrcd0.MoveNext()
			End While
			' Both euro boxes get the accumulated euro value.
			NetTransferred.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
			CambiatiInforEuro.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
			If Not IsNt(Parziale_cambiato) Then
				' The rate is euro per unit of currency; in the example above it is 50 / 1000 =
				' 0.050000.
				ExchangeRate.Text = FormatNumber(Math.Round(Parziale_Euro_Cambiato / Parziale_cambiato, 6), 6)
			End If
			' Shows the total actually priced, which stays below the target when the days run out
			' first.
			If Not IsNt(Parziale_cambiato) Then AmountInCurrency.Text = FormatNumber(Parziale_cambiato, 2)
			' Both branches copy NetTransferred into CambiatiInforEuro and then subtract one from
			' the other, so the difference field ends at zero whichever way Check1 is set.
			If Check1.CheckState = 1 Then
				CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
				DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
			Else
				CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
				DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
			End If
			Call Close_rrcd()

		Else
			' For codes up to 1001, the euro value and the currency amount are both the typed
			' amount.
			Parziale_Euro_Cambiato = (CDbl(AmountInCurrency.Text) + 0)
			Parziale_cambiato = (CDbl(AmountInCurrency.Text) + 0)
			NetTransferred.Text = FormatNumber(Parziale_Euro_Cambiato, 2)

			NetTransferred.Text = FormatNumber(Parziale_Euro_Cambiato, 2)

			If Check1.CheckState = 1 Then
				CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
				DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
			Else
				CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
				DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
				CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
				DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
			End If

			' Uses the same euro-per-unit formula, so 250 typed gives 250 / 250 = 1.000000.
			If Not IsNt(Parziale_cambiato) Then
				ExchangeRate.Text = FormatNumber(Math.Round(Parziale_Euro_Cambiato / Parziale_cambiato, 6), 6)
			End If
		End If
	End Sub
End Class
