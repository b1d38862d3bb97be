' Records a transfer and works out its euro counterpart for the form. Calcola_LifoUIC fills
' NetTransferred, Lifo and ExchangeRate from the chosen currency, amount and date. For any
' currency other than 1001 it walks positive balances on the transfers account newest date first.
' Salva_ProjToOngScarica then reads those same text boxes and the shared C_ selections to append a
' Transfershq row. The two routines share module-level state (TblInput, cn, rrcd0, rrcd1 and the
' Parziale and Importo fields), so the calculation must run before the save for the stored figures
' to match.
Imports VB = Microsoft.VisualBasic
Partial Public Class TransfersProjToOng
    Inherits System.Windows.Forms.Form

    Private Sub Salva_ProjToOngScarica()
        ' A row is written only when the currency differs from 1001; salvataggio_pn is still set
        ' True for 1001, with nothing stored.
        If C_ValutaSC <> 1001 Then
            TblInput = "Select * from Transfershq "
            ' Cursor type 0 and lock type 3 are ADO's forward-only cursor with optimistic locking,
            ' which lets AddNew and Update work on this recordset.
            rrcd1.Open(TblInput, cn, 0, 3)
            rrcd1.AddNew()
            With rrcd1
                ' The handler is armed only after Open and AddNew, so errors from those two calls
                ' reach the caller without the cleanup below.
                On Error GoTo ErrScarica
                .Fields("Iddate").Value = Iddate.Text
                ' Gross and net both take the converted euro amount and every charge field is 0,
                ' so the row shows a transfer with no deductions.
                .Fields("grossTransferred").Value = NetTransferred.Text
                .Fields("Transfercharges").Value = 0
                .Fields("NetTransferred").Value = NetTransferred.Text
                .Fields("grossbirr").Value = AmountInCurrency.Text
                .Fields("bankcharges").Value = 0
                .Fields("Received").Value = AmountInCurrency.Text
                ' Only this column is rounded to 6 decimals; ExchangeRateAltraValuta below takes
                ' the text as typed.
                .Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate.Text), 6)
                ' When the transaction number box is empty the column is left unset rather than
                ' given an empty string.
                If Numerotransazione_S.Text <> "" Then
                    .Fields("numerotransazione").Value = Numerotransazione_S.Text
                End If
                .Fields("idprogetto").Value = C_ProgettoRendiconto
                .Fields("IDContoBanca").Value = C_contobanca
                .Fields("IDContoSpese").Value = C_ContoSpese_C
                .Fields("Valuta").Value = C_ValutaSC
                .Fields("ExchangeRateAltraValuta").Value = ExchangeRate.Text
                .Fields("AmountInCurrency").Value = AmountInCurrency.Text
                .Fields("TransferChargesAV").Value = 0
                .Fields("ValutaCaricata").Value = C_ValutaSC
                .Fields("idsede").Value = C_SedeC
                .Fields("IdSede1").Value = C_sede_1
                ' An empty administrative office falls back to the competence office, and the
                ' shared field keeps that value after the save.
                If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("idgruppo1").Value = 0
                .Fields("idgruppo2").Value = 0
                .Fields("idgruppo3").Value = 0
                .Fields("IdProgettoAdmin").Value = C_Contatto
                .Fields("idorigine").Value = C_SedeOrigine
                .Fields("IdDestinazione").Value = C_SedeDestino
            End With
            ' The row must be committed before the Execute below can see its IdAutonumber.
            Cn_rcd1Update(rrcd1)
            Call Close_rrcd()
            ' The key is built as Id_SedeGlobale * 10000000 + IdAutonumber, so office 3 and
            ' autonumber 42 give 30000042. Every row with a null id is set this way, not just the
            ' new one.
            cn.Execute("Update Transfershq set ID = " & Id_SedeGlobale * 10000000 & " + IdAutonumber  where id is null")
        End If
        salvataggio_pn = True
        Exit Sub

ErrScarica:
        ' A failed field or Update drops the pending row and closes the shared recordset, so later
        ' saves can open it again; the error goes on to the caller.
        Dim exScarica As Exception = Err.GetException()
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Throw exScarica
    End Sub

    Private Sub Calcola_LifoUIC()
        Dim t, SaltoDiLinea As Integer
        Dim grossbirr As Decimal

        ' With no currency chosen, focus goes to the currency combo and nothing is computed.
        If IsNothing.IsNt(C_ValutaSC) Then
            DataCombo1.Focus()
            Exit Sub
        End If

        ' An empty amount leaves every output box unchanged.
        If IsNothing.IsNt(AmountInCurrency.Text) Then Exit Sub
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If


        ' NetTransferred is CambioUIC's conversion of the amount at Iddate, rounded and shown to 2
        ' decimals.
        NetTransferred.Text = FormatNumber(Math.Round(CambioUIC(DataCombo1.Text, CDbl(AmountInCurrency.Text), Iddate.Text), 2), 2)
        Call Close_rrcd()



        ' For 1001 the amount is its own counterpart, so Lifo repeats it. The rate is the amount
        ' over NetTransferred: 500 over 250.00 gives 2.000000.
        If C_ValutaSC = 1001 Then
            Parziale_cambiato = CDbl(AmountInCurrency.Text)
            Parziale_Euro_Cambiato = CDbl(AmountInCurrency.Text)
            Lifo.Text = AmountInCurrency.Text
            ExchangeRate.Text = FormatNumber(Math.Round(CDbl(AmountInCurrency.Text) / CDbl(NetTransferred.Text), 6), 6)
            Exit Sub
        Else
            ' This first query totals the open balance across all dates; its result goes into the
            ' local grossbirr, and Importo_cambiato is set from the amount.
            TblInput = " SELECT "
            TblInput = TblInput & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
            TblInput = TblInput & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
            TblInput = TblInput & vbCrLf & " FROM partitadoppia   "
            TblInput = TblInput & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
            TblInput = TblInput & vbCrLf & " where "
            ' DateSerial rolls day overflow into the next month, so a date of 31 Jan gives 1 Feb,
            ' and the strict "<" then includes the whole of Iddate.
            DComodo = DateSerial(Year(Iddate.Text), Month(Iddate.Text), DateAndTime.Day(Iddate.Text) + 1)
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
            ' The NOT EXISTS drops any transaction, matched by number and office, that also posts
            ' to one of the configured exchange-difference or exchange-risk accounts.
            TblInput = TblInput & vbCrLf & " and (   NOT EXISTS"
            TblInput = TblInput & vbCrLf & "         (   SELECT  IdConto FROM  Partitadoppia AS B"
            TblInput = TblInput & vbCrLf & "  WHERE"
            TblInput = TblInput & vbCrLf & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
            TblInput = TblInput & vbCrLf & "     and B.idsede = Partitadoppia.idsede)"
            ' SaltoDiLinea marks where the subquery text ends. InStr then searches only what comes
            ' after it, so the outer "and (" does not count as already opened.
            SaltoDiLinea = Len(TblInput)
            ' The first configured account opens "and (" and later ones join with "or". With the A
            ' and P accounts set, the result is "and ( b.idconto = A or b.idconto = P".
            If Not IsNothing.IsNt(Id_contoDiffCambioA()) Then
                t = InStr(SaltoDiLinea, TblInput, "and (")
                If t = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
            End If


            If Not IsNothing.IsNt(Id_contoDiffCambioP()) Then
                t = InStr(SaltoDiLinea, TblInput, "and (")
                If t = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
            End If

            If Not IsNothing.IsNt(Id_contoSpravvRischiCambioA()) Then
                t = InStr(SaltoDiLinea, TblInput, "and (")
                If t = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
            End If

            If Not IsNothing.IsNt(Id_contoSpravvRischiCambioP()) Then
                t = InStr(SaltoDiLinea, TblInput, "and (")
                If t = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()

            End If
            ' The ")" closes the account group only if one was opened. The following "))" then
            ' closes the subquery and the outer "and (".
            t = InStr(SaltoDiLinea, TblInput, "and (")
            If t > 0 Then
                TblInput = TblInput & ")"
            End If
            TblInput = TblInput & "))  "
            ' Only a balance that is positive both in currency and in euro counts.
            TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
            TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"

            rrcd0.Open(TblInput, cn)
            Importo_cambiato = CDbl(AmountInCurrency.Text) + 0
            If Not rrcd0.EOF Then
                grossbirr = rrcd0.Fields("grossbirr").Value
            Else
                grossbirr = 0
            End If
            rrcd0.Close()

            ' The same filter runs again, grouped by date and newest first, so the walk below uses
            ' the latest balances before older ones.
            TblInput = " SELECT "
            TblInput = TblInput & vbCrLf & " datatransazione, "
            TblInput = TblInput & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
            TblInput = TblInput & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
            TblInput = TblInput & vbCrLf & " FROM partitadoppia   "
            TblInput = TblInput & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
            TblInput = TblInput & vbCrLf & " where "
            DComodo = DateSerial(Year(Iddate.Text), Month(Iddate.Text), DateAndTime.Day(Iddate.Text) + 1)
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
            SaltoDiLinea = Len(TblInput)
            If Not IsNothing.IsNt(Id_contoDiffCambioA()) Then
                t = InStr(SaltoDiLinea, TblInput, "and (")
                If t = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
            End If


            If Not IsNothing.IsNt(Id_contoDiffCambioP()) Then
                t = InStr(SaltoDiLinea, TblInput, "and (")
                If t = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
            End If

            If Not IsNothing.IsNt(Id_contoSpravvRischiCambioA()) Then
                t = InStr(SaltoDiLinea, TblInput, "and (")
                If t = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
            End If

            If Not IsNothing.IsNt(Id_contoSpravvRischiCambioP()) Then
                t = InStr(SaltoDiLinea, TblInput, "and (")
                If t = 0 Then
                    TblInput = TblInput & vbCrLf & " and ("
                Else
                    TblInput = TblInput & vbCrLf & " or "
                End If
                TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()

            End If
            t = InStr(SaltoDiLinea, TblInput, "and (")
            If t > 0 Then
                TblInput = TblInput & ")"
            End If
            TblInput = TblInput & "))  "
            TblInput = TblInput & vbCrLf & " group by datatransazione "
            TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
            TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"
            TblInput = TblInput & vbCrLf & " order by datatransazione desc"
            rrcd0.Open(TblInput, cn)
            ' When no dated balance exists, the target becomes 0, the loop does not run, and Lifo
            ' shows 0.
            If Not rrcd0.EOF Then
                Importo_cambiato = CDbl(AmountInCurrency.Text) + 0
            Else
                Importo_cambiato = 0
            End If
            Euro_Cambiato = 0
            Parziale_cambiato = 0
            Parziale_Euro_Cambiato = 0
            ' Whole dates are taken while the running total stays under the amount, and an exact
            ' match takes the date and stops. Otherwise only the remainder is converted at that
            ' date's own rate. Target 1000: a date with 600/300 is taken whole; the next, 800/200,
            ' overshoots, so its rate is 4 and the remaining 400 gives 100, for a euro total of
            ' 400.
            Do While Not rrcd0.EOF
                If rrcd0.Fields("grossbirr").Value + Parziale_cambiato < Importo_cambiato Then
                    Parziale_cambiato += rrcd0.Fields("grossbirr").Value
                    Parziale_Euro_Cambiato += rrcd0.Fields("NetTransferred").Value
                ElseIf rrcd0.Fields("grossbirr").Value + Parziale_cambiato = Importo_cambiato Then
                    Parziale_cambiato += rrcd0.Fields("grossbirr").Value
                    Parziale_Euro_Cambiato += rrcd0.Fields("NetTransferred").Value
                    Exit Do
                Else
                    rapporto = 0
                    ' rapporto is currency units per euro on that date, kept to 12 decimals before
                    ' it is used as a divisor.
                    rapporto = Math.Round(rrcd0.Fields("grossbirr").Value / rrcd0.Fields("NetTransferred").Value, 12)
                    Parziale = Math.Round(((Importo_cambiato - Parziale_cambiato) / rapporto), 2)
                    Parziale_cambiato = Importo_cambiato
                    Parziale_Euro_Cambiato += Math.Round(Parziale, 6)
                    Exit Do
                End If
                rrcd0.MoveNext()

            Loop

            Importo_cambiato = CDbl(AmountInCurrency.Text)
            ' Lifo shows the euro total from the walk, rounded to 2 decimals.
            Lifo.Text = FormatNumber(Parziale_Euro_Cambiato, 2)

            ' The LIFO total is replaced here by CambioUIC's conversion, so ExchangeRate reflects
            ' that conversion rather than the Lifo figure.
            Parziale_Euro_Cambiato = Math.Round(CambioUIC(DataCombo1.Text, CDbl(AmountInCurrency.Text), Iddate.Text), 2)
            Parziale_cambiato = CDbl(AmountInCurrency.Text)


            If Not IsNothing.IsNt(Parziale_Euro_Cambiato) Then
                ' The rate is the amount over its converted euro value, to 6 decimals: 1000 over
                ' 400 gives 2.500000.
                ExchangeRate.Text = FormatNumber(Math.Round(Parziale_cambiato / Parziale_Euro_Cambiato, 6), 6)
            End If
            Call Close_rrcd()
        End If
    End Sub

End Class
