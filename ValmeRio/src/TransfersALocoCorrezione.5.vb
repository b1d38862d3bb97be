' Loads an existing transfer into the correction form and supplies the helpers behind its rate,
' description and date-driven fields. The form's Load handler calls VisualizzaC when N_transizione
' is set, after it has zeroed the account fields. VisualizzaC reads the PartitaDoppia rows of that
' transaction for office Sede_Passaggio in idtransazione order. It maps the first three rows to
' the transferred amounts, the bank account and the charge. It then derives the rate, gross and
' currency net and fills the combos. CambioInv looks up a stored rate for the chosen date and
' currency, and ExchangeRate_Enter uses it when the rate field is empty.
Option Strict Off
Option Explicit On

Partial Friend Class TransfersALocoCorrezione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the net in currency, which is AmountInCurrency minus TransfersChargeValuta, filled
    ''' when a transfer is loaded.
    ''' </summary>
    Public WithEvents NettoValuta As System.Windows.Forms.TextBox
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label


    Private Sub VisualizzaC()

        ' Both the transaction number and the office are needed, because the query filters on
        ' both.
        If IsNothing.IsNt(N_transizione) Or IsNothing.IsNt(Sede_Passaggio) Then Exit Sub

        On Error Resume Next

        ' Every amount and the date are reset first, so values from an earlier transfer do not
        ' survive rows that lack them.
        ExchangeRate.Text = FormatNumber(0, 6)
        Transfercharges.Text = FormatNumber(0, 2)
        TransfersChargeValuta.Text = FormatNumber(0, 2)
        NetTransferred.Text = FormatNumber(0, 2)
        grossTransferred.Text = FormatNumber(0, 2)
        AmountInCurrency.Text = FormatNumber(0, 2)
        Iddate.Text = ""
        C_sede_1 = 0
        Numerotransazione.Text = N_transizione
        C_sede_1 = Sede_Passaggio
        TblOutput = "SELECT * FROM PartitaDoppia "
        TblOutput = TblOutput & " WHERE NumeroTransazione = "
        TblOutput = TblOutput & Numerotransazione.Text
        TblOutput = TblOutput & " and idsede = "
        TblOutput = TblOutput & C_sede_1
        TblOutput = TblOutput & " ORDER BY idtransazione  "

        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim riga As Long = 1

        ' At most three rows are read, and riga counts them from 1; any further rows of the
        ' transaction are ignored.
        Do While riga <> 4 AndAlso Not rrcd4.EOF

            On Error Resume Next
            Iddate.Text = CDate(rrcd4.Fields("dataTransazione").Value)
            ' When DataReport converts, it replaces dataTransazione; if that conversion fails, the
            ' statement is skipped and the transaction date stays.
            Iddate.Text = CDate(rrcd4.Fields("DataReport").Value)

            C_ProgettoRendiconto = rrcd4.Fields("Idprogettorendiconto").Value
            C_SedeCompetenza = rrcd4.Fields("Idsedecompetenza").Value

            C_sede_1 = rrcd4.Fields("idsede").Value

            Idsede_1.Text = C_sede_1
            C_SedeAmm = rrcd4.Fields("idsedeamm").Value

            If Not IsNothing.IsNt(C_SedeAmm) Then ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            ' Each row's date is checked as a single-day range; a failure clears the form and
            ' abandons the load.
            If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Close_rrcd()
                Iddate.Text = ""
                C_SedeCompetenza = 0
                C_sede_1 = 0
                Numerotransazione.Text = ""
                C_sede_1 = 0
                Idsede_1.Text = ""
                Azzera()
                Exit Sub
            End If

            C_ProgettoRendiconto = rrcd4.Fields("Idprogettorendiconto").Value
            C_Valuta_1 = rrcd4.Fields("IdValuta").Value
            ' C_Cambio_1 holds the idmastro of the row's account, not a rate; a value of 4 picks
            ' out the charge row.
            Dim C_Cambio_1 As Double = CaricaValore("conti", "idmastro", "idconto", rrcd4.Fields("idconto").Value)
            ' Row 1 is read as the transfer only when its account is the F_ContoInvii or
            ' F_ContoTransfers one. Gross and net start from eurodepositi; if europrelievi is
            ' positive, net and currency amount take the negated withdrawals, so europrelievi 1200
            ' gives NetTransferred -1200,00.
            If (riga = 1 And (rrcd4.Fields("idconto").Value = F_ContoInvii() Or rrcd4.Fields("idconto").Value = F_ContoTransfers())) _
             Then

                grossTransferred.Text = FormatNumber(rrcd4.Fields("eurodepositi").Value, 2)
                NetTransferred.Text = FormatNumber(rrcd4.Fields("eurodepositi").Value, 2)

                If (rrcd4.Fields("europrelievi").Value > 0) Then
                    NetTransferred.Text = FormatNumber(rrcd4.Fields("europrelievi").Value * -1, 2)
                    AmountInCurrency.Text = FormatNumber(rrcd4.Fields("importoprelievi").Value * -1, 2)
                End If

            ElseIf riga = 2 And C_Cambio_1 <> 4 Then

                ' Row 2 gives the bank account and group that Command1_Click requires before
                ' saving.
                C_contobanca = rrcd4.Fields("idconto").Value
                C_idgruppo2 = rrcd4.Fields("IdGruppo").Value


                grossTransferred.Text = FormatNumber(rrcd4.Fields("europrelievi").Value, 2)

                AmountInCurrency.Text = FormatNumber(rrcd4.Fields("importoprelievi").Value, 2)

                If Not IsNothing.IsNt(rrcd4.Fields("Description").Value) Then Descrizione.Text = rrcd4.Fields("Description").Value

                ' A deposit on the bank row flips the sign, mirroring row 1: eurodepositi 1200
                ' gives gross -1200,00.
                If (rrcd4.Fields("eurodepositi").Value > 0) Then
                    grossTransferred.Text = FormatNumber(rrcd4.Fields("eurodepositi").Value * -1, 2)

                    AmountInCurrency.Text = FormatNumber(rrcd4.Fields("importodepositi").Value * -1, 2)

                End If
            ElseIf riga = 3 And C_Cambio_1 = 4 Then
                ' The contact combo and its label are shown only when a charge row exists.
                With DataCombo4
                    .Enabled = True
                    .Visible = True
                    Label27.Visible = True

                End With

                If Not IsNothing.IsNt(C_Contatto) Then DataCombo4.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)

                ' The charge row sets the expense account, which decides whether a contact and
                ' badge are asked for later.
                C_ContoSpese = rrcd4.Fields("idconto").Value

                C_idgruppo1 = rrcd4.Fields("IdGruppo").Value
                C_ProgettoRendiconto = rrcd4.Fields("Idprogettorendiconto").Value

                On Error Resume Next
                Transfercharges.Text = FormatNumber(rrcd4.Fields("eurodepositi").Value, 2)

                TransfersChargeValuta.Text = FormatNumber(rrcd4.Fields("importodepositi").Value, 2)

                If (rrcd4.Fields("europrelievi").Value > 0) Then
                    Transfercharges.Text = FormatNumber(rrcd4.Fields("europrelievi").Value * -1, 2)

                    TransfersChargeValuta.Text = FormatNumber(rrcd4.Fields("importoprelievi").Value * -1, 2)

                End If

            End If

            Descrizione.Text = rrcd4.Fields("description").Value


            riga = riga + 1

            rrcd4.MoveNext()
        Loop


        Close_rrcd()

        ' Rate = AmountInCurrency / NetTransferred to 6 places, so 1500,00 / 1200,00 gives
        ' 1,250000. A zero or empty amount gives 1,000000, written with a comma as decimal
        ' separator.
        If Not IsNothing.IsNt(AmountInCurrency.Text) AndAlso CDbl(AmountInCurrency.Text) <> 0 AndAlso CDbl(NetTransferred.Text) <> 0 Then
            ExchangeRate.Text = FormatNumber(Math.Round(AmountInCurrency.Text / NetTransferred.Text, 6), 6)
        Else
            ExchangeRate.Text = "1,000000"
        End If


        If Not IsNothing.IsNt(C_SedeCompetenza) Then
            If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeCompetenza
        End If

        ' A missing or zero gross is rebuilt as net plus charges, e.g. 1192,00 + 8,00 = 1200,00.
        If IsNothing.IsNt(grossTransferred.Text) OrElse CDbl(grossTransferred.Text) = 0 Then grossTransferred.Text = CDbl(NetTransferred.Text) + CDbl(Transfercharges.Text)

        ' The rate is computed again after gross may have been filled, with the same formula and
        ' fallback.
        If Not IsNothing.IsNt(grossTransferred.Text) AndAlso CDbl(AmountInCurrency.Text) <> 0 AndAlso CDbl(NetTransferred.Text) <> 0 Then
            ExchangeRate.Text = FormatNumber(Math.Round(AmountInCurrency.Text / NetTransferred.Text, 6), 6)
        Else
            ExchangeRate.Text = "1,000000"
        End If

        If Not IsNothing.IsNt(C_SedeCompetenza) Then
            ' An empty administrative office defaults to the office of competence, as in the Load
            ' handler.
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then C_SedeAmm = C_SedeCompetenza
        End If


        Carica_Conti()
        Carica_Conti_spese()

        If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
            With DcProgetto
                .Text = F_TitoloBreve(C_ProgettoRendiconto) & " - " & C_ProgettoRendiconto
            End With
        End If

        ' The currency list is rebuilt only when a currency was read, using the query text built
        ' for the project's office.
        If Not IsNothing.IsNt(C_Valuta_1) Then
            sql = StringaCaricaValute(Sede_progetto(C_ProgettoRendiconto))
            CaricaCBValute(DataCombo2)
        End If
        With DataCombo2
            .Text = CaricaValore("valute", "descrizione", "id", C_Valuta_1)
        End With

        With DCBanca1
            .Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)

        End With
        With DcSpese
            .Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese)

        End With

        With DataCombo4
            .Text = CaricaValore("contatti", "nomesocietà ", "idcontatto", C_Contatto)

        End With

        If Not IsNothing.IsNt(C_SedeCompetenza) Then
            With ComboSede
                .Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            End With
        End If
        If IsNothing.IsNt(C_SedeAmm) = False Then
            With ComboSedeAmm
                .Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            End With
        End If

        ' Currency net = AmountInCurrency − TransfersChargeValuta, so 1500,00 − 10,00 gives
        ' 1490,00.
        If Not IsNothing.IsNt(AmountInCurrency.Text) And Not IsNothing.IsNt(TransfersChargeValuta.Text) Then

            NettoValuta.Text = FormatNumber(CDbl(AmountInCurrency.Text), 2)
            NettoValuta.Text = FormatNumber(CDbl(AmountInCurrency.Text) - CDbl(TransfersChargeValuta.Text), 2)

        End If
        Iddate.Focus()


    End Sub

    ''' <summary>
    ''' An empty description gets a default text; in both cases the whole text is selected so typing
    ''' replaces it.
    ''' </summary>
    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        If IsNothing.IsNt(Descrizione.Text) Then
            Descrizione.Text = "Invio fondi "

            With Descrizione
                .Select(0, Len(.Text))
            End With
        Else
            With Descrizione
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        ' Enter and Tab are consumed, and focus moves to the currency combo only once a
        ' description exists.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNothing.IsNt(Descrizione.Text) Then
                DataCombo2.Enabled = True
                DataCombo2.Focus()

                DataCombo2.Focus()

            End If
        End If
    End Sub
    Private Sub ExchangeRate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExchangeRate.Enter

        ' Only an empty rate is filled from the stored table, at 4 decimals; a rate already typed
        ' or loaded is kept.
        If IsNothing.IsNt(ExchangeRate.Text) Then ExchangeRate.Text = FormatNumber(CambioInv(), 4, TriState.False)

        With ExchangeRate
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Returns 0 when the date is invalid, no currency is chosen, no row matches or Tasso is null
    ''' or zero. Otherwise it returns the first matching rate rounded to 4 places.
    ''' </summary>
    Private Function CambioInv() As Decimal

        CambioInv = 0
        If (IsDate(Iddate.Text) = False) Then Exit Function
        If IsNothing.IsNt(DataCombo2.Text) Then Exit Function

        sql$ = "select * from   "
        ' F_UsaUic chooses which rate table is queried; both are searched the same way.
        If F_UsaUic() Then
            sql$ = sql$ & vbCrLf & " CambiUIC  " & ""
        Else
            sql$ = sql$ & vbCrLf & " CambiInfoEuro  " & ""
        End If
        sql$ = sql$ & vbCrLf & " where ("
        ' A row matches when its inizio–fine period contains the entered date.
        sql$ = sql$ & vbCrLf & " (inizio <=" & StringaData(Iddate.Text) & ")"
        sql$ = sql$ & vbCrLf & " and  "
        sql$ = sql$ & vbCrLf & " (fine >=" & StringaData(Iddate.Text) & ")"
        sql$ = sql$ & vbCrLf & ")  "
        ' The currency text is matched as a substring of isoValuta, with single quotes doubled so
        ' the text cannot break the literal.
        sql$ = sql$ & vbCrLf & "AND ( isoValuta like  '%" & Replace(DataCombo2.Text, "'", "''") & "%' )"
        rrcd30.Open(sql$, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        On Error Resume Next
        If rrcd30.EOF Or rrcd30.BOF Then
            CambioInv = 0
        Else
            Dim rate As Decimal
            If Not IsNothing.IsNt(rrcd30.Fields("Tasso").Value) Then rate = rrcd30.Fields("Tasso").Value
            If IsNothing.IsNt(rate) Then
                CambioInv = 0
            Else
                CambioInv = Math.Round(rate, 4)
            End If
        End If
        rrcd30.Close()

    End Function

    Private Sub ExchangeRate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ExchangeRate.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Dots become commas, so a rate typed as 1.25 is read as 1,25 under the comma-decimal
            ' culture the form's literals assume.
            ExchangeRate.Text = Replace(ExchangeRate.Text, ".", ",")
            TransfersChargeValuta.Focus()
        End If
    End Sub

    Private Sub TransfersALocoCorrezione_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        Label21.Width = Me.Width
        ' Label21 is placed at the top left and spans the form's width; its height is not in the
        ' specified bounds, so it keeps its current height.
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

    End Sub
End Class
