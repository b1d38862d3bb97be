' Works out how much of a requested currency amount is covered by earlier movements on the
' transfers account, and the euro value and exchange rate that follow. Calcola_Tasso first sums
' the available balance and caps AmountInCurrency to it. For currencies coded above 1001 it then
' reads the balance per transaction date and uses up days newest first, prorating the last day, to
' price the amount in euro. The results go to NetTransferred, CambiatiInforEuro,
' DiffCambioCambiati and ExchangeRate. It shares class-level state (TblInput, rrcd0, cn and the
' Parziale_* accumulators) and calls Close_rrcd so rrcd0 is free before it is reopened.
Imports ADODB


Partial Public Class TransfersProjToOng
    Inherits Form


    Private Sub Calcola_Tasso()

        ' Needs a currency, an amount and a valid date before querying; otherwise it returns
        ' early, moving focus to the missing currency or date field.
        If IsNothing.IsNt(C_ValutaSC) Then DataCombo1.Focus() : Exit Sub
        If IsNothing.IsNt(AmountInCurrency.Text) Then Exit Sub
        If Not IsDate(Iddate.Text) Then Iddate.Focus() : Exit Sub

        Dim I0 As Integer
        Dim NetTransferredAmount As Decimal
        ' rrcd0 is a shared recordset, so it is closed before Open is called on it again below.
        Close_rrcd()


        ' The first query has no GROUP BY, so it returns at most one row: the currency balance
        ' (grossbirr) and euro balance (netTransferred) of the transfers account before Iddate.
        TblInput = " SELECT "
        TblInput = TblInput & " Sum(importoprelievi-importodepositi) AS grossbirr, "
        TblInput = TblInput & " Sum(europrelievi-eurodepositi) AS netTransferred"
        TblInput = TblInput & " FROM partitadoppia   "
        TblInput = TblInput & " INNER JOIN Valute AS V ON idValuta = V.Id"
        TblInput = TblInput & " where "
        TblInput = TblInput & " (datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
        TblInput = TblInput & " and idconto = " & F_ContoTransfers() 'questo è necssario ,senno calcola in euro anche altre prestazioni del fornitore
        'non solo quelle dei Transfers
        If Not IsNothing.IsNt(C_SedeC) Then TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        If UsaSedeAmm() Then
            If Not IsNothing.IsNt(C_SedeAmm) Then TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
        End If

        TblInput = TblInput & " and "
        TblInput = TblInput & " idprogettorendiconto = " & C_ProgettoRendiconto
        TblInput = TblInput & " and  "
        TblInput = TblInput & " idValuta = " & C_ValutaSC
        ' The NOT EXISTS subquery compares rows of the same transaction (same NumeroTransazione
        ' and idsede), narrowed by the optional account filters built next.
        TblInput = TblInput & " and (" & "   NOT EXISTS"
        TblInput = TblInput & "         (" & "   SELECT  IdConto FROM  Partitadoppia AS B"
        TblInput = TblInput & " " & " WHERE"
        TblInput = TblInput & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
        TblInput = TblInput & "     and B.idsede = Partitadoppia.idsede)"

        'aggiunto x eliminare le scritture di chiusura e riapetura,con diff. a favore in euro./.
        I0 = Len(TblInput)

        If Not IsNothing.IsNt(Id_contoDiffCambioA) Then
            ' I0 holds the query length before any filter, so InStr starting there only sees newly
            ' appended text. The first configured account therefore opens " and (" and each later
            ' one joins with " or ". With both DiffCambio accounts set, the tail reads " and (
            ' b.idconto = A or  b.idconto = P".
            If InStr(I0, TblInput, "and (") Then
                TblInput = TblInput & " or "
            Else
                TblInput = TblInput & " and ("
            End If
            TblInput = TblInput & " b.idconto = " & Id_contoDiffCambioA()
        End If

        If Not IsNothing.IsNt(Id_contoDiffCambioP) Then
            If InStr(I0, TblInput, "and (") Then
                TblInput = TblInput & " or "
            Else
                TblInput = TblInput & " and ("
            End If
            TblInput = TblInput & " b.idconto = " & Id_contoDiffCambioP()
        End If

        If Not IsNothing.IsNt(Id_contoSpravvRischiCambioA) Then
            If InStr(I0, TblInput, "and (") Then
                TblInput = TblInput & " or "
            Else
                TblInput = TblInput & " and ("
            End If
            TblInput = TblInput & " b.idconto = " & Id_contoSpravvRischiCambioA()
        End If

        If Not IsNothing.IsNt(Id_contoSpravvRischiCambioP) Then
            If InStr(I0, TblInput, "and (") Then
                TblInput = TblInput & " or "
            Else
                TblInput = TblInput & " and ("
            End If
            TblInput = TblInput & " b.idconto = " & Id_contoSpravvRischiCambioP()
        End If

        ' Closes the account group only if one was opened; the "))" that follows closes the
        ' subquery and the outer "and (".
        If InStr(I0, TblInput, "and (") > 0 Then
            TblInput = TblInput & ")"
        End If
        'finito aggiunto x eliminare scritture di chiusura e riaperture con differenze cambi
        TblInput = TblInput & "))  "
        ' HAVING over the single implicit group drops the row unless both sums are positive, so a
        ' non-positive balance leaves rrcd0 at EOF.
        TblInput = TblInput & " having  Sum(importoprelievi-importodepositi) >0 "
        TblInput = TblInput & " and Sum(europrelievi-eurodepositi) > 0"

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Adding 0 converts the textbox string to a number.
        Importo_cambiato = AmountInCurrency.Text + 0
        ' Currency 1001 reads the euro column and any other currency reads the currency column; an
        ' empty result counts as 0.
        NetTransferredAmount = If(rrcd0.EOF, 0, If(C_ValutaSC = 1001, rrcd0.Fields("NetTransferred").Value, rrcd0.Fields("grossbirr").Value))
        If Not IsNothing.IsNt(NetTransferredAmount) Then
            If NetTransferredAmount < 0 Then
                AmountInCurrency.Text = FormatNumber(0, 2)
                Close_rrcd()
                AmountInCurrency.Focus()
                Exit Sub
            ElseIf NetTransferredAmount < Importo_cambiato Then
                AmountInCurrency.Text = FormatNumber(NetTransferredAmount, 2)
                ' Both branches copy NetTransferred into CambiatiInforEuro before subtracting, so
                ' DiffCambioCambiati comes out as 0.00 either way.
                If Check1.CheckState = CheckState.Checked Then
                    CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                    DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
                Else
                    CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                    DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
                    CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                    DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
                End If
            End If

        End If
        rrcd0.Close()

        ' Only currencies coded above 1001 are priced day by day; the Else branch treats the
        ' amount as already in euro.
        If C_ValutaSC > 1001 Then
            TblInput = " SELECT "
            TblInput = TblInput & " datatransazione, "
            TblInput = TblInput & " Sum(importoprelievi-importodepositi) AS grossbirr, "
            TblInput = TblInput & " Sum(europrelievi-eurodepositi) AS netTransferred"
            TblInput = TblInput & " FROM partitadoppia   "
            TblInput = TblInput & " INNER JOIN Valute AS V ON idValuta = V.Id"
            TblInput = TblInput & " where "

            ' Uses the following day with "<" so movements on Iddate itself are included.
            DComodo = DateSerial(Year(Iddate.Text), Month(Iddate.Text), Day(Iddate.Text) + 1)

            TblInput = TblInput & " (datatransazione < " & StringaData(DComodo) & " )"
            TblInput = TblInput & " and idconto = " & F_ContoTransfers()
            If Not IsNothing.IsNt(C_SedeC) Then TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
            If UsaSedeAmm() Then
                If Not IsNothing.IsNt(C_SedeAmm) Then TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If

            TblInput = TblInput & " and "
            TblInput = TblInput & " idprogettorendiconto = " & C_ProgettoRendiconto
            TblInput = TblInput & " and  "
            TblInput = TblInput & " idValuta = " & C_ValutaSC
            TblInput = TblInput & " and (" & "   NOT EXISTS"
            TblInput = TblInput & "         (" & "   SELECT  IdConto FROM  Partitadoppia AS B"
            TblInput = TblInput & " " & " WHERE"
            TblInput = TblInput & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
            TblInput = TblInput & "     and B.idsede = Partitadoppia.idsede)"

            'aggiunto x eliminare le scritture di chiusura e riapetura,con diff. a favore in euro./.
            I0 = Len(TblInput)

            If Not IsNothing.IsNt(Id_contoDiffCambioA) Then
                If InStr(I0, TblInput, "and (") Then
                    TblInput = TblInput & " or "
                Else
                    TblInput = TblInput & " and ("
                End If
                TblInput = TblInput & " b.idconto = " & Id_contoDiffCambioA()
            End If

            If Not IsNothing.IsNt(Id_contoDiffCambioP) Then
                If InStr(I0, TblInput, "and (") Then
                    TblInput = TblInput & " or "
                Else
                    TblInput = TblInput & " and ("
                End If
                TblInput = TblInput & " b.idconto = " & Id_contoDiffCambioP()
            End If

            If Not IsNothing.IsNt(Id_contoSpravvRischiCambioA) Then
                If InStr(I0, TblInput, "and (") Then
                    TblInput = TblInput & " or "
                Else
                    TblInput = TblInput & " and ("
                End If
                TblInput = TblInput & " b.idconto = " & Id_contoSpravvRischiCambioA()
            End If

            If Not IsNothing.IsNt(Id_contoSpravvRischiCambioP) Then
                If InStr(I0, TblInput, "and (") Then
                    TblInput = TblInput & " or "
                Else
                    TblInput = TblInput & " and ("
                End If
                TblInput = TblInput & " b.idconto = " & Id_contoSpravvRischiCambioP()
            End If

            If InStr(I0, TblInput, "and (") > 0 Then
                TblInput = TblInput & ")"
            End If

            TblInput = TblInput & "))  "
            ' Grouping by date gives one balance per day. Descending order makes the loop consume
            ' the most recent days first.
            TblInput = TblInput & " group by datatransazione "
            TblInput = TblInput & " having  Sum(importoprelievi-importodepositi) >0 "
            TblInput = TblInput & " and Sum(europrelievi-eurodepositi) > 0"
            TblInput = TblInput & " order by datatransazione desc"

            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' With no qualifying days the target is 0, so everything below comes out as zero.
            Importo_cambiato = If(Not rrcd0.EOF, AmountInCurrency.Text + 0, 0)

            Euro_Cambiato = 0
            Parziale_cambiato = 0
            Parziale_Euro_Cambiato = 0


            ' Accumulates whole days while they stay below the target, stops exactly on a match,
            ' and prorates the day that would overshoot.
            Do While Not rrcd0.EOF
                If Parziale_cambiato + rrcd0.Fields("grossbirr").Value < Importo_cambiato Then
                    Parziale_cambiato = Parziale_cambiato + rrcd0.Fields("grossbirr").Value

                    Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + rrcd0.Fields("NetTransferred").Value

                ElseIf Parziale_cambiato + rrcd0.Fields("grossbirr").Value = Importo_cambiato Then
                    Parziale_cambiato = Parziale_cambiato + rrcd0.Fields("grossbirr").Value
                    Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + rrcd0.Fields("NetTransferred").Value

                    Exit Do
                Else
                    rapporto = 0
                    ' rapporto is that day's currency per euro. For example, 800 currency for 25
                    ' euro gives 32.
                    rapporto = Math.Round(rrcd0.Fields("grossbirr").Value / rrcd0.Fields("NetTransferred").Value, 12)

                    ' Converts the remaining currency to euro at that day's rate. For example,
                    ' target 1000 after a first day of 600 for 20 euro: 400 / 32 = 12.5, so the
                    ' euro total is 32.5.
                    Parziale = Math.Round((Importo_cambiato - Parziale_cambiato) / rapporto, 2)
                    Parziale_cambiato = Importo_cambiato
                    Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + Math.Round(Parziale, 6)

                    Exit Do
                End If
                rrcd0.MoveNext()
            Loop
            NetTransferred.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
            CambiatiInforEuro.Text = FormatNumber(Parziale_Euro_Cambiato, 2) 'aggiunto x diff cambio

            ' Rate is euro per currency unit. In the example above, 32.5 / 1000 = 0.032500.
            If Not IsNothing.IsNt(Parziale_cambiato) Then
                ExchangeRate.Text = FormatNumber(Math.Round((Parziale_Euro_Cambiato / Parziale_cambiato), 6), 6)
            End If

            AmountInCurrency.Text = FormatNumber(Parziale_cambiato, 2)


            ' As above, both branches end with CambiatiInforEuro equal to NetTransferred and a
            ' zero difference.
            If Check1.CheckState = CheckState.Checked Then
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
            Else
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
            End If


            ' Releases rrcd0 so the next call can reopen it.
            Close_rrcd()
        Else
            ' For currency codes up to 1001, the currency amount and the euro amount are the same
            ' figure.
            Parziale_Euro_Cambiato = AmountInCurrency.Text + 0
            Parziale_cambiato = AmountInCurrency.Text + 0

            NetTransferred.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
            NetTransferred.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
            If Check1.CheckState = CheckState.Checked Then
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
            Else
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
                CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
            End If

            ' Currency and euro totals are equal here, so any rate written is 1.000000.
            If Not IsNothing.IsNt(Parziale_cambiato) Then
                ExchangeRate.Text = FormatNumber(Math.Round((Parziale_Euro_Cambiato / Parziale_cambiato), 6), 6)
            End If


        End If

    End Sub

End Class
