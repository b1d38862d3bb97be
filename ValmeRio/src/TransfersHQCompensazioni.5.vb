' Works out the euro value of a foreign-currency transfer amount by last-in-first-out use of
' earlier positive balances on the transfers account, and keeps the euro, difference and rate
' boxes of the compensation form in step. Calcola_Lifo reads the currency, amount and date boxes
' and writes the plain converted value into NetTransferred. It then queries partitadoppia through
' the shared connection cn and recordset rrcd0, walking balances grouped by date from newest to
' oldest to fill Lifo. The CambiatiInforEuro handlers compute from NetTransferred and Grossbirr,
' so they rely on NetTransferred already holding a number, which Calcola_Lifo writes.
Imports ADODB

Partial Friend Class TransfersHQCompensazioni
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The CambiatiInforEuro handlers read and write these boxes. Grossbirr holds the currency
    ''' amount, CambiatiInforEuro its euro value, DiffCambioCambiati the euro gap to NetTransferred
    ''' and ExchangeRate_C their ratio. Bankcharges takes focus once the entry is accepted.
    ''' </summary>
    Public WithEvents ExchangeRate_C As TextBox
    Public WithEvents CambiatiInforEuro As TextBox
    Public WithEvents DiffCambioCambiati As TextBox
    Public WithEvents Grossbirr As TextBox
    Public WithEvents Bankcharges As TextBox

    ''' <summary>
    ''' Fills NetTransferred with the date-rate conversion of AmountInCurrency and Lifo with the
    ''' euro cost of that amount taken from the newest positive daily balances first. It leaves
    ''' Parziale_cambiato and Parziale_Euro_Cambiato holding the amount and its converted value, not
    ''' the LIFO sums.
    ''' </summary>
    Private Sub Calcola_Lifo()
        Dim InStrNSNO As Integer
        Dim LunghezzaStringa As Integer

        Dim ImportoGrossbirr As Decimal
        Dim NetTransferred As Double
        ' If the currency or amount is missing or the date is invalid, it returns before changing
        ' anything.
        If IsNt(C_ValutaSC) Then DataCombo1.Focus() : Exit Sub
        If IsNt(AmountInCurrency.Text) Then Exit Sub
        If Not IsDate(Iddate.Text) Then Iddate.Focus() : Exit Sub

        ' The local NetTransferred shadows the text box of the same name, which is why the box is
        ' reached through Me.
        NetTransferred = CambiUtilizza.Cambio(DataCombo1.Text, CDbl(AmountInCurrency.Text), Iddate.Text)
        Me.NetTransferred.Text = FormatNumber(NetTransferred, 2)

        Close_rrcd()
        ' For this currency no layers are walked. Lifo and both partial fields take the amount as
        ' typed, and the rate is amount divided by its converted value.
        If C_ValutaSC = 1001 Then ' VALUTA SCRITTURA DI COMPENSAZIONE
            Parziale_cambiato = AmountInCurrency.Text
            Parziale_Euro_Cambiato = AmountInCurrency.Text
            Lifo.Text = AmountInCurrency.Text
            Me.ExchangeRate.Text = FormatNumber(System.Math.Round(AmountInCurrency.Text / Me.NetTransferred.Text, 6), 6)
            Exit Sub
        End If

        ' The first query returns one aggregate row over all qualifying entries. With HAVING and
        ' no GROUP BY, that row exists only when both totals are positive.
        TblInput = " SELECT "

        TblInput = TblInput & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
        TblInput = TblInput & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
        TblInput = TblInput & vbCrLf & " FROM partitadoppia   "
        TblInput = TblInput & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"

        TblInput = TblInput & vbCrLf & " where "

        ' The bound is the day after the chosen date and the comparison is strict, so every entry
        ' dated on the chosen day is included.
        DComodo = DateSerial(Year(Iddate.Text), Month(Iddate.Text), Day(Iddate.Text) + 1)
        TblInput = TblInput & vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"

        TblInput = TblInput & vbCrLf & " and idconto = " & F_ContoTransfers()

        If Not IsNt(C_SedeC) Then
            TblInput = TblInput & vbCrLf & " and idsedecompetenza = " & C_SedeC
        End If
        If UsaSedeAmm() Then
            If Not IsNt(C_SedeAmm) Then
                TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If
        End If
        TblInput = TblInput & vbCrLf & " and "
        TblInput = TblInput & vbCrLf & " idprogettorendiconto = " & C_ProgettoRendiconto
        TblInput = TblInput & vbCrLf & " and  "
        TblInput = TblInput & vbCrLf & " idValuta = " & C_ValutaSC
        ' The NOT EXISTS drops whole transactions, matched on NumeroTransazione and idsede, in
        ' which another line books to one of the exchange-difference accounts added below.
        TblInput = TblInput & vbCrLf & " and (   NOT EXISTS"
        TblInput = TblInput & vbCrLf & "         (   SELECT  IdConto FROM  Partitadoppia AS B"
        TblInput = TblInput & vbCrLf & "  WHERE"
        TblInput = TblInput & vbCrLf & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
        TblInput = TblInput & vbCrLf & "     and B.idsede = Partitadoppia.idsede)"
        ' LunghezzaStringa marks the end of the fixed text, so InStr from there finds only an "and
        ' (" added by these blocks. The first configured account opens the group and each later
        ' one is joined with "or".
        LunghezzaStringa = Len(TblInput)

        If Not IsNt(Id_contoDiffCambioA) Then
            InStrNSNO = InStr(LunghezzaStringa, TblInput, "and (")
            If InStrNSNO = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
        End If
        If Not IsNt(Id_contoDiffCambioP) Then
            InStrNSNO = InStr(LunghezzaStringa, TblInput, "and (")
            If InStrNSNO = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
        End If
        If Not IsNt(Id_contoSpravvRischiCambioA) Then
            InStrNSNO = InStr(LunghezzaStringa, TblInput, "and (")
            If InStrNSNO = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
        End If
        If Not IsNt(Id_contoSpravvRischiCambioP) Then
            InStrNSNO = InStr(LunghezzaStringa, TblInput, "and (")
            If InStrNSNO = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
        End If
        ' The account group is closed only if it was opened. The "))" after it closes the subquery
        ' and the outer "and (".
        InStrNSNO = InStr(LunghezzaStringa, TblInput, "and (")
        If InStrNSNO > 0 Then
            TblInput = TblInput & ")"
        End If
        TblInput = TblInput & "))  "
        TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
        TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Adding 0 forces the text into a number under late binding.
        Importo_cambiato = AmountInCurrency.Text + 0
        ' A missing row means the totals were not positive, so the balance counts as 0.
        If Not rrcd0.EOF Then
            ImportoGrossbirr = rrcd0.Fields("grossbirr").Value
        Else
            ImportoGrossbirr = 0
        End If
        rrcd0.Close()

        ' The second query uses the same filter grouped by transaction date, newest first, and
        ' keeps only dates whose currency and euro sums are both positive. These are the layers
        ' that are used up LIFO.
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

        If Not IsNt(C_SedeC) Then
            TblInput = TblInput & vbCrLf & " and idsedecompetenza = " & C_SedeC
        End If
        If UsaSedeAmm() Then
            If Not IsNt(C_SedeAmm) Then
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
        LunghezzaStringa = Len(TblInput)

        If Not IsNt(Id_contoDiffCambioA()) Then
            InStrNSNO = InStr(LunghezzaStringa, TblInput, "and (")
            If InStrNSNO = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
        End If
        If Not IsNt(Id_contoDiffCambioP()) Then
            InStrNSNO = InStr(LunghezzaStringa, TblInput, "and (")
            If InStrNSNO = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
        End If
        If Not IsNt(Id_contoSpravvRischiCambioA()) Then
            InStrNSNO = InStr(LunghezzaStringa, TblInput, "and (")
            If InStrNSNO = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
        End If
        If Not IsNt(Id_contoSpravvRischiCambioP()) Then
            InStrNSNO = InStr(LunghezzaStringa, TblInput, "and (")
            If InStrNSNO = 0 Then
                TblInput = TblInput & vbCrLf & " and ("
            Else
                TblInput = TblInput & vbCrLf & " or "
            End If
            TblInput = TblInput & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
        End If
        InStrNSNO = InStr(LunghezzaStringa, TblInput, "and (")
        If InStrNSNO > 0 Then
            TblInput = TblInput & ")"
        End If
        TblInput = TblInput & "))  "
        TblInput = TblInput & vbCrLf & " group by datatransazione "
        TblInput = TblInput & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
        TblInput = TblInput & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"
        TblInput = TblInput & vbCrLf & " order by datatransazione desc"

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' With no layers the target becomes 0, so the loop does nothing and Lifo shows 0.
        If Not rrcd0.EOF Then
            Importo_cambiato = AmountInCurrency.Text + 0
        Else
            Importo_cambiato = 0
        End If
        Euro_Cambiato = 0

        Parziale_cambiato = 0
        Parziale_Euro_Cambiato = 0

        ' Whole layers are added while they stay below the target, the loop stops on an exact
        ' match, and an overflowing layer is used only in part. Example: target 1000 with layers
        ' 600/60 and 800/100 gives 60 after the first layer. The second gives a ratio of 8 and
        ' (1000-600)/8 = 50, so Lifo = 110.00.
        Do While Not rrcd0.EOF
            If Parziale_cambiato + rrcd0.Fields("grossbirr").Value < Importo_cambiato Then
                Parziale_cambiato = Parziale_cambiato + rrcd0.Fields("grossbirr").Value
                Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + rrcd0.Fields("NetTransferred").Value
            ElseIf Parziale_cambiato + rrcd0.Fields("grossbirr").Value = Importo_cambiato Then
                Parziale_cambiato = Parziale_cambiato + rrcd0.Fields("grossbirr").Value
                Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + rrcd0.Fields("NetTransferred").Value
                Exit Do
            Else
                ' rapporto is currency per euro for this date, rounded to 12 places. The currency
                ' still needed, divided by it, gives the euro share, rounded to 2 places. If the
                ' layers run out first, Lifo is the euro sum of every layer.
                rapporto = 0
                rapporto = System.Math.Round(rrcd0.Fields("grossbirr").Value / rrcd0.Fields("NetTransferred").Value, 12)
                Parziale = (Importo_cambiato - Parziale_cambiato) / rapporto
                Parziale = System.Math.Round(Parziale, 2)
                Parziale_cambiato = Importo_cambiato
                Parziale_Euro_Cambiato = Parziale_Euro_Cambiato + System.Math.Round(Parziale, 6)
                Exit Do
            End If
            rrcd0.MoveNext()
        Loop

        Importo_cambiato = AmountInCurrency.Text

        Lifo.Text = FormatNumber(Parziale_Euro_Cambiato, 2)
        ' After Lifo is shown, the shared partials are overwritten with the amount and its
        ' date-rate conversion. ExchangeRate therefore reflects the plain conversion, not the LIFO
        ' cost, and keeps its old text when IsNt flags the converted value.
        Parziale_Euro_Cambiato = System.Math.Round(CambiUtilizza.Cambio(DataCombo1.Text, CDbl(AmountInCurrency.Text), Iddate.Text), 2)
        Parziale_cambiato = AmountInCurrency.Text
        If Not IsNt(Parziale_Euro_Cambiato) Then
            Me.ExchangeRate.Text = FormatNumber(System.Math.Round(Parziale_cambiato / Parziale_Euro_Cambiato, 6), 6)
        End If

        Close_rrcd()

    End Sub


    ''' <summary>
    ''' On entry, focus is sent back to DataCombo2 until a real currency is chosen and to Grossbirr
    ''' until it is filled. Then the euro value and the gap to NetTransferred are prefilled.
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
        If IsNt(Grossbirr.Text) Then
            Grossbirr.Focus()
            Exit Sub
        End If
        ' From here on, a failing conversion or format, such as non-numeric text, skips that
        ' statement instead of raising an error.
        On Error Resume Next
        ' When Check1 is checked, Grossbirr is converted at the date's rate for the DataCombo2
        ' currency. Otherwise the euro value copies NetTransferred, which makes the difference 0.
        If Check1.CheckState = CheckState.Checked Then
            Me.CambiatiInforEuro.Text = FormatNumber(System.Math.Round(CambiUtilizza.Cambio(DataCombo2.Text, CDbl(Me.Grossbirr.Text), Iddate.Text), 2), 2)
        Else
            Me.CambiatiInforEuro.Text = FormatNumber(Me.NetTransferred.Text, 2)
        End If

        ' Example: NetTransferred 110.00 and CambiatiInforEuro 105.50 give DiffCambioCambiati
        ' 4.50.
        Me.DiffCambioCambiati.Text = FormatNumber(Me.NetTransferred.Text + 0 - (Me.CambiatiInforEuro.Text + 0), 2)

        ' All text is selected so that typing replaces the prefilled value.
        With CambiatiInforEuro
            .Select(0, Len(.Text))
        End With

    End Sub


    ''' <summary>
    ''' Enter (13) or Tab (9) accepts the euro value. Numeric text is normalised, formatted to 2
    ''' places, and used to recompute the difference and the rate before focus moves to Bankcharges.
    ''' A missing date sends focus to Iddate instead.
    ''' </summary>
    Private Sub CambiatiInforEuro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CambiatiInforEuro.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(CambiatiInforEuro.Text) Then
                If IsNt(CambiatiInforEuro.Text) Then
                    CambiatiInforEuro.Focus()
                Else
                    Dim ImportoStringa As String
                    ImportoStringa = CambiatiInforEuro.Text
                    ' ControllaVirgola receives the typed text before it is formatted.
                    ControllaVirgola(ImportoStringa)
                    CambiatiInforEuro.Text = FormatNumber(ImportoStringa, 2)

                    If Not IsDate(Iddate.Text) Then
                        Iddate.Focus()
                    Else
                        If IsNt(CambiatiInforEuro.Text) Then
                            Iddate.Focus()
                        Else
                            Me.DiffCambioCambiati.Text = FormatNumber(Me.NetTransferred.Text + 0 - (Me.CambiatiInforEuro.Text + 0), 2)

                            If Not IsNt(CambiatiInforEuro.Text) Then
                                ' The rate is stored unformatted as currency per euro. For
                                ' example, Grossbirr 1000 over 110.00 gives 9.0909….
                                ExchangeRate_C.Text = (Me.Grossbirr.Text + 0) / (CambiatiInforEuro.Text + 0)
                            Else
                                ExchangeRate_C.Text = FormatNumber(1, 6)
                            End If
                            Bankcharges.Focus()
                        End If
                    End If
                End If
            Else
                ' Non-numeric text is selected in full and focus stays in the box so the user can
                ' retype it.
                With CambiatiInforEuro
                    .Select(0, Len(.Text))
                End With
                CambiatiInforEuro.Focus()
            End If
        End If
        ' The key is written back unchanged. It is marked handled only when its code is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' On entry the whole amount is selected so a new value replaces the old one.
    ''' </summary>
    Private Sub AmountInCurrency_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AmountInCurrency.Enter
        With AmountInCurrency
            .Select(0, Len(.Text))
        End With
    End Sub

End Class
