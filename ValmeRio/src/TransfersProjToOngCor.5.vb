' Works out how much of a foreign-currency amount is covered by earlier positive balances on the
' account returned by F_ContoTransfers, and what that amount is worth in euro. Calcola_Tasso reads
' the currency, amount and date from the form and queries partitadoppia through cn into rrcd0. It
' caps the amount at the balance available before the date. For C_ValutaSC above 1001 it then
' walks per-day balances, newest first, to price the amount. Results go back into
' AmountInCurrency, NetTransferred, CambiatiInforEuro, DiffCambioCambiati and ExchangeRate.
Imports ADODB
#Disable Warning IDE1006 ' Naming rule violation: These words must begin with upper case characters
Partial Friend Class TransfersProjToOngCor
#Enable Warning IDE1006 ' Naming rule violation: These words must begin with upper case characters
    Inherits System.Windows.Forms.Form
    Private Sub Calcola_Tasso()

        ' A currency, an amount and a valid date are all needed before any query is built. A
        ' missing currency or a bad date moves focus to the field that needs input, while a
        ' missing amount simply returns.
        If IsNt(C_ValutaSC) Then
            DataCombo1.Focus()
            Exit Sub
        End If
        If IsNt(AmountInCurrency.Text) Then Exit Sub
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If

        Close_rrcd()
        ' The first query totals currency (grossbirr) and euro (netTransferred) movements before
        ' the chosen date, with no grouping, to get the whole balance available for this project
        ' and currency.
        sql = " SELECT "
        sql = sql & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
        sql = sql & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
        sql = sql & vbCrLf & " FROM partitadoppia   "
        sql = sql & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
        sql = sql & vbCrLf & " and idconto = " & F_ContoTransfers()

        ' The site filters are added only when a value is set, so an empty C_SedeC or C_SedeAmm
        ' widens the total to every site.
        If Not IsNt(C_SedeC) Then
            sql = sql & vbCrLf & " and idsedecompetenza = " & C_SedeC
        End If

        If UsaSedeAmm() Then
            If Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If
        End If

        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idprogettorendiconto = " & C_ProgettoRendiconto
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " idValuta = " & C_ValutaSC
        ' The NOT EXISTS subquery drops every transaction that has a row, under the same
        ' NumeroTransazione and idsede, on one of the exchange-difference or risk-provision
        ' accounts listed below.
        sql = sql & vbCrLf & " and (   NOT EXISTS"
        sql = sql & vbCrLf & "         (   SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede = Partitadoppia.idsede)"

        Dim L1 As Integer
        Dim PosToken As Integer
        ' L1 marks the end of the text built so far, so InStr searching from L1 finds only an "and
        ' (" added after it. The first account that is set opens " and (", each later one adds "
        ' or ", and a closing bracket follows only if at least one was added.
        L1 = Len(sql)

        If Not IsNt(Id_contoDiffCambioA()) Then
            PosToken = InStr(L1, sql, "and (")
            If PosToken = 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " or "
            End If
            sql = sql & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
        End If

        If Not IsNt(Id_contoDiffCambioP()) Then
            PosToken = InStr(L1, sql, "and (")
            If PosToken = 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " or "
            End If
            sql = sql & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
        End If

        If Not IsNt(Id_contoSpravvRischiCambioA()) Then
            PosToken = InStr(L1, sql, "and (")
            If PosToken = 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " or "
            End If
            sql = sql & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
        End If

        If Not IsNt(Id_contoSpravvRischiCambioP()) Then
            PosToken = InStr(L1, sql, "and (")
            If PosToken = 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " or "
            End If
            sql = sql & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
        End If

        PosToken = InStr(L1, sql, "and (")
        If PosToken > 0 Then
            sql = sql & vbCrLf & ")"
        End If

        ' These two brackets close the subquery and the bracket opened before NOT EXISTS.
        sql = sql & vbCrLf & "))  "
        sql = sql & vbCrLf & " and not ("
        ' The transactions in Numerotransazione_C and Numerotransazione_S are excluded so their
        ' own rows don't count toward the balance. Val turns an empty box into 0.
        sql = sql & vbCrLf & " numerotransazione = " & Val(Numerotransazione_C.Text)
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " numerotransazione = " & Val(Numerotransazione_S.Text)
        sql = sql & vbCrLf & ")"


        ' Because of HAVING, a returned row always has both sums above zero. Otherwise rrcd0 is at
        ' EOF and the total is taken as 0.
        sql = sql & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
        sql = sql & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"


        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Importo_cambiato = AmountInCurrency.Text + 0
        Dim Importo_cambiata_Totale As Decimal
        If Not rrcd0.EOF Then
            ' For currency 1001 the euro column is the one compared with the amount, and for any
            ' other currency the gross currency column is used.
            If C_ValutaSC = 1001 Then
                Importo_cambiata_Totale = rrcd0.Fields("NetTransferred").Value
            Else
                Importo_cambiata_Totale = rrcd0.Fields("grossbirr").Value
            End If

        Else
            Importo_cambiata_Totale = 0
        End If
        If Not IsNt(Importo_cambiata_Totale) Then
            If Importo_cambiata_Totale < 0 Then
                AmountInCurrency.Text = FormatNumber(0, 2)
                Close_rrcd()
                AmountInCurrency.Focus()
                Exit Sub
            End If
            ' An amount larger than the balance is cut down to the balance. For example, a request
            ' of 1500 with 1200 available becomes 1200.00.
            If Importo_cambiata_Totale < Importo_cambiato Then
                AmountInCurrency.Text = FormatNumber(Importo_cambiata_Totale, 2)
                If Check1.CheckState = CheckState.Checked Then
                Else
                    ' The unchecked branch sets CambiatiInforEuro from NetTransferred and then
                    ' takes the difference between those two fields, so DiffCambioCambiati comes
                    ' out as 0.00.
                    CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                    DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)

                    CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                    DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)

                End If
            End If
        End If

        rrcd0.Close()


        ' Only currencies above 1001 are priced from history. Any other currency falls to the Else
        ' branch, where the euro value equals the amount.
        If C_ValutaSC > 1001 Then
            sql = " SELECT "
            sql = sql & vbCrLf & " datatransazione, "
            sql = sql & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
            sql = sql & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
            sql = sql & vbCrLf & " FROM partitadoppia   "
            sql = sql & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
            sql = sql & vbCrLf & " where "

            ' DateSerial rolls Day+1 over month ends, for example 31 Jan to 1 Feb. With the strict
            ' "<", this query includes the whole chosen day, unlike the first query.
            DComodo = DateSerial(Year(Iddate.Text), Month(Iddate.Text), Day(Iddate.Text) + 1)
            sql = sql & vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"

            sql = sql & vbCrLf & " and idconto = " & F_ContoTransfers()

            If Not IsNt(C_SedeC) Then
                sql = sql & vbCrLf & " and idsedecompetenza = " & C_SedeC
            End If

            If UsaSedeAmm() Then
                If Not IsNt(C_SedeAmm) Then
                    sql = sql & vbCrLf & " and idsedeamm = " & C_SedeAmm
                End If
            End If

            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = " & C_ProgettoRendiconto
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " idValuta = " & C_ValutaSC
            sql = sql & vbCrLf & " and (   NOT EXISTS"
            sql = sql & vbCrLf & "         (   SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & "     and B.idsede = Partitadoppia.idsede)"


            L1 = Len(sql)

            If Not IsNt(Id_contoDiffCambioA()) Then
                PosToken = InStr(L1, sql, "and (")
                If PosToken = 0 Then
                    sql = sql & vbCrLf & " and ("
                Else
                    sql = sql & vbCrLf & " or "
                End If
                sql = sql & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
            End If

            If Not IsNt(Id_contoDiffCambioP()) Then
                PosToken = InStr(L1, sql, "and (")
                If PosToken = 0 Then
                    sql = sql & vbCrLf & " and ("
                Else
                    sql = sql & vbCrLf & " or "
                End If
                sql = sql & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
            End If

            If Not IsNt(Id_contoSpravvRischiCambioA()) Then
                PosToken = InStr(L1, sql, "and (")
                If PosToken = 0 Then
                    sql = sql & vbCrLf & " and ("
                Else
                    sql = sql & vbCrLf & " or "
                End If
                sql = sql & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
            End If

            If Not IsNt(Id_contoSpravvRischiCambioP()) Then
                PosToken = InStr(L1, sql, "and (")
                If PosToken = 0 Then
                    sql = sql & vbCrLf & " and ("
                Else
                    sql = sql & vbCrLf & " or "
                End If
                sql = sql & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
            End If

            PosToken = InStr(L1, sql, "and (")
            If PosToken > 0 Then
                sql = sql & vbCrLf & ")"
            End If

            sql = sql & vbCrLf & "))  "
            sql = sql & vbCrLf & " and not ("
            sql = sql & vbCrLf & " numerotransazione = " & Val(Numerotransazione_C.Text)
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & Val(Numerotransazione_S.Text)
            sql = sql & vbCrLf & ")"

            ' Grouping by datatransazione with descending order gives one positive balance per
            ' day, newest first, for the loop below to consume.
            sql = sql & vbCrLf & " group by datatransazione "
            sql = sql & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
            sql = sql & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"
            sql = sql & vbCrLf & " order by datatransazione desc"

            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' With no qualifying days the target stays at 0, the loop does not run, and every
            ' output becomes 0.00.
            If Not rrcd0.EOF Then
                Importo_cambiato = AmountInCurrency.Text + 0
            Else
                Importo_cambiato = 0
            End If
            Euro_Cambiato = 0
            Parziale_cambiato = 0
            Parziale_Euro_Cambiato = 0

            ' Whole days are added while they stay below the target. A day that reaches it exactly
            ' is added and ends the loop. A day that overshoots is used only for the remainder,
            ' priced at that day's own currency-per-euro ratio.
            Do While Not rrcd0.EOF
                If Parziale_cambiato + rrcd0.Fields("grossbirr").Value < Importo_cambiato Then
                    Parziale_cambiato = Parziale_cambiato + rrcd0.Fields("grossbirr").Value
                    Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + rrcd0.Fields("NetTransferred").Value
                Else
                    If Parziale_cambiato + rrcd0.Fields("grossbirr").Value = Importo_cambiato Then
                        Parziale_cambiato = Parziale_cambiato + rrcd0.Fields("grossbirr").Value
                        Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + rrcd0.Fields("NetTransferred").Value
                        Exit Do
                    Else
                        ' Example: target 1000, newest day gross 600 / net 20, next day gross 800
                        ' / net 25. After the first day the running totals are 600 and 20. The
                        ' next day gives rapporto 32 and a remainder of 400/32 = 12.50, so the
                        ' euro total is 32.50. NetTransferred is never zero here, because HAVING
                        ' keeps only days with a positive euro sum.
                        rapporto = 0
                        rapporto = Math.Round(rrcd0.Fields("grossbirr").Value / rrcd0.Fields("NetTransferred").Value, 12)
                        Parziale = Math.Round((Importo_cambiato - Parziale_cambiato) / rapporto, 2)
                        Parziale_cambiato = Importo_cambiato
                        Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + Math.Round(Parziale, 6)
                        Exit Do
                    End If
                End If

                rrcd0.MoveNext()
            Loop

            ' The currency total is written back to AmountInCurrency. It is smaller than the
            ' request only when all the days together fell short of it.
            NetTransferred.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
            CambiatiInforEuro.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
            AmountInCurrency.Text = FormatNumber(Parziale_cambiato, 2)


            ' The rate is currency per euro, built from the displayed texts by implicit
            ' conversion. For the example, 1000 / 32.50 gives 30.769231.
            If Not IsNt(AmountInCurrency.Text) And Not IsNt(NetTransferred.Text) Then
                Dim d As Double
                d = AmountInCurrency.Text / NetTransferred.Text
                ExchangeRate.Text = FormatNumber(Math.Round(d, 6), 6)
            Else
                ExchangeRate.Text = FormatNumber(0, 6)
            End If
            ' Both branches copy NetTransferred into CambiatiInforEuro. The unchecked branch also
            ' resets DiffCambioCambiati to the difference, which is zero.
            If Check1.CheckState = CheckState.Checked Then
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
            Else
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
            End If

            Close_rrcd()
        Else

            ' For currency 1001 and below, no history is read: the euro value is the amount
            ' itself, so a nonzero amount gives an ExchangeRate of 1.000000.
            Parziale_Euro_Cambiato = AmountInCurrency.Text + 0
            Parziale_cambiato = AmountInCurrency.Text + 0

            NetTransferred.Text = FormatNumber(Parziale_Euro_Cambiato, 2)


            NetTransferred.Text = FormatNumber(Parziale_Euro_Cambiato, 2)

            If Check1.CheckState = CheckState.Checked Then
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
            Else
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
            End If

            ' This repeats the rate calculation from the history branch, so ExchangeRate is
            ' refreshed on every path that reaches this point.
            If Not IsNt(AmountInCurrency.Text) And Not IsNt(NetTransferred.Text) Then
                Dim d As Double
                d = AmountInCurrency.Text / NetTransferred.Text
                ExchangeRate.Text = FormatNumber(Math.Round(d, 6), 6)
            Else
                ExchangeRate.Text = FormatNumber(0, 6)
            End If
        End If
Return4:
    End Sub

End Class
