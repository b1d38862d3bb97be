' Handles data entry and posting for a compensation transfer between two projects with an exchange
' difference. The keyboard and selection handlers fill currency, office and project fields and
' move focus along the entry order. DiffCambioCambiati_Enter derives the second exchange rate and
' the exchange difference from the amounts already typed. Command1_Click checks every required
' input, runs the unload postings with negated amounts and then the load postings, and stores the
' resulting transaction numbers in one linking row. Azzera then clears the form for the next
' entry, both after a successful save and after an error.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class TransfersHQCompensazioni
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Before the linking row is saved, each of these two boxes takes the matching main transaction
    ''' number if it is still empty.
    ''' </summary>
    Public WithEvents NumeroTransazioneGcC As System.Windows.Forms.TextBox
    Public WithEvents NumeroTransazioneGcS As System.Windows.Forms.TextBox
    Public WithEvents Numerotransazione_DC As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Numerotransazione_C As System.Windows.Forms.TextBox
    Public WithEvents ComboSedeAmm1 As System.Windows.Forms.ComboBox
    Public WithEvents DcDCambio As System.Windows.Forms.ComboBox
    Public WithEvents DcSpese As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Enter (13) or Tab (9) confirms the office. It reloads the office text from elencosedi for
    ''' the chosen id, refreshes the display and moves focus to the first currency combo.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(C_SedeAmm) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            Visualizza()

            DataCombo1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' F3 with no modifier key opens the filtered office view. Shift plus F3 is ignored.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSedeAmm.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            VisualizzaFiltraAmm()
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen office id in C_SedeAmm1 and shows its display text. If nothing is
    ''' selected, the stored id and the text are left unchanged.
    ''' </summary>
    Private Sub ComboSedeAmm1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm1.SelectionChangeCommitted

        If ComboSedeAmm1.SelectedValue Is Nothing Then Exit Sub

        C_SedeAmm1 = ComboSedeAmm1.SelectedValue

        ComboSedeAmm1.Text = ComboSedeAmm1.GetItemText(ComboSedeAmm1.SelectedItem)

        DataCombo2.Focus()

    End Sub

    Private Sub ComboSedeAmm1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm1.Enter
        ComboSedeAmm1.Select(0, Len(ComboSedeAmm1.Text))
    End Sub

    ''' <summary>
    ''' On Enter or Tab with no second office chosen, this defaults to the competence office
    ''' C_SedeCompetenza_C when that one is set, then moves on to the second currency combo.
    ''' </summary>
    Private Sub ComboSedeAmm1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(C_SedeAmm1) And Not IsNt(C_SedeCompetenza_C) Then
                C_SedeAmm1 = C_SedeCompetenza_C
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            End If
            DataCombo2.Focus()
        End If
        ' Writes the key back unchanged. Only a zero code would mark the keystroke as handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Validates the input first and then posts. The unload postings must run before the load
    ''' postings, and the linking row is written last, once all transaction numbers exist.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' During the checks a failing statement is skipped; once the postings start, the first
        ' error goes to the handler below.
        On Error Resume Next
        Condizione = ""

        If Not IsDate(Iddate.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        ' A non-empty exchange difference is refused while no exchange-difference account is
        ' chosen, because there would be no account to post it to.
        If IsNT(C_ContoDiffC) Then

            If Not IsNt(DiffCambioCambiati.Text) Then

                DcDCambio.Focus()
                Exit Sub
            End If
        End If


        If IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        If IsNt(C_progetto_Crendiconto_C) Then
            DcProgetto.Focus()
            Exit Sub
        End If


        If IsNt(C_ContoTransfers) Then

            Iddate.Focus()
            Exit Sub
        End If


        If IsNt(C_contobanca) Then
            DCBanca1.Focus()
            Exit Sub
        End If


        If IsNt(C_ContoBanca_C) Then
            DCBanca1.Focus()
            Exit Sub
        End If

        If IsNt(Descrizione.Text) Then
            Descrizione.Focus()
            Exit Sub
        End If


        ' Id_Progetto is set before the date checks and postings that follow.
        Id_Progetto = C_ProgettoRendiconto

        ' The date must be valid for both the source project and the counterpart project in the
        ' current office. The same date is passed as start and end.
        If Not ControllaDate(Iddate.Text, Iddate.Text, C_ProgettoRendiconto, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub


        End If

        If Not ControllaDate(Iddate.Text, Iddate.Text, C_progetto_Crendiconto_C, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub


        End If


        ' A missing or zero rate is refused for either side, since the amounts are converted with
        ' these rates.
        If Not IsNumeric(ExchangeRate.Text) Or ExchangeRate.Text = 0 Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            AmountInCurrency.Focus()
            Exit Sub
        End If
        If Not IsNumeric(ExchangeRate_C.Text) Or ExchangeRate_C.Text = 0 Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            AmountInCurrency.Focus()
            Exit Sub
        End If


        If Not IsNumeric(NetTransferred.Text) Or IsNt(NetTransferred.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            NetTransferred.Focus()
            Exit Sub
        End If


        If Not IsNumeric(NetTransferred.Text) Or IsNt(NetTransferred.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            NetTransferred.Focus()
            Exit Sub
        End If

        ' Bank charges can only be posted when an expense account has been chosen for them.
        If Not IsNt(Bankcharges.Text) And IsNt(C_ContoSpese_C) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)

            DcSpese.Focus()
            Exit Sub
        End If

        If IsNt(C_ValutaSC) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DataCombo1.Focus()
            Exit Sub
        End If
        If Not IsNumeric(Grossbirr.Text) Or IsNt(Grossbirr.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)

            Grossbirr.Focus()
            Exit Sub
        End If
        If Not IsNumeric(received.Text) Or IsNt(received.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)

            received.Focus()
            Exit Sub
        End If

        If IsNt(C_ValutaC) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)

            Exit Sub
        End If
        If IsNt(C_ValutaC) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)

            Exit Sub
        End If

        If IsNt(C_ValutaSC) Then
            C_ValutaSC = C_ValutaSC
        End If

        ' Both currency ids must be numeric before anything is posted.
        If Not IsNumeric(C_ValutaC) Or Not IsNumeric(C_ValutaSC) Then

            MsgBox(S_SelCurr, MsgBoxStyle.OkOnly) 'Seleziona le prime due valute e poi riprova
            Exit Sub
        End If

        ' From here on, the first error shows its message and jumps to the reset. Postings already
        ' made by then are not undone here.
        On Error GoTo errore
        ' The unload side is posted with negated amounts. For example, 1.500,00 becomes -1.500,00
        ' for AggLgg_CambioScarica and Salva_Scarica, and the next two lines restore the sign.
        AmountInCurrency.Text = FormatNumber(AmountInCurrency.Text * -1, 2)
        NetTransferred.Text = FormatNumber(NetTransferred.Text * -1, 2)

        AggLgg_CambioScarica()   'scarica saldo incasso e scarico importi
        Salva_Scarica()

        AmountInCurrency.Text = FormatNumber(AmountInCurrency.Text * -1, 2)
        NetTransferred.Text = FormatNumber(NetTransferred.Text * -1, 2)


        ' The load side runs in a fixed order: the main, S and charge rows, then the exchange
        ' difference, and last the load save and the reversals.
        AggLgg_CambioCarica()    'scarica conto diff cambi e carica importi definitivi
        SalvaRiga()
        SalvaRigaS()
        SalvaRigaOneri()
        AggLgg_DiffCambi()
        Salva_Carica()

        AggLgg_CambioStorni()

        Close_rrcd()
        If IsNt(NumeroTransazioneGcS.Text) Then

            NumeroTransazioneGcS.Text = Numerotransazione_S.Text

        End If
        If IsNt(NumeroTransazioneGcC.Text) Then

            NumeroTransazioneGcC.Text = Numerotransazione_C.Text

        End If

        ' Records the four transaction numbers of this operation under the form name and office.
        ' Any number still empty is stored as 0.
        With rrcd1
            sql = "select * from partitadoppiaCollegate"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .AddNew()
            .Fields("Form").Value = "TransfersHQCompensazioni"
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0

            If Not IsNt(Numerotransazione_S.Text) Then
                .Fields("numerotransazione").Value = Numerotransazione_S.Text
            End If
            If Not IsNt(NumeroTransazioneGcS.Text) Then
                .Fields("NumeroTransazione1").Value = NumeroTransazioneGcS.Text
            End If


            If Not IsNt(Numerotransazione_C.Text) Then
                .Fields("NumeroTransazione2").Value = Numerotransazione_C.Text
            End If
            If Not IsNt(NumeroTransazioneGcC.Text) Then
                .Fields("NumeroTransazione3").Value = NumeroTransazioneGcC.Text
            End If
            .Fields("idsede").Value = Id_SedeGlobale
            .Update()

            .Close()
        End With


        ' Only reached when no error occurred. In both cases control ends at Azzera.
        E_UpdateDataFattura()

        GoTo vaiaazzera
errore:
        MsgBox(Err.Description)
        Resume vaiaazzera

vaiaazzera:
        Azzera()

    End Sub

    ''' <summary>
    ''' Clears the amounts, transaction numbers, chosen offices and expense account, and disables
    ''' the save button. The counterpart project C_progetto_Crendiconto_C is kept, and its title is
    ''' shown again.
    ''' </summary>
    Private Sub Azzera()

        C_Contatto = 0

        Iddate.Text = ""
        Grossbirr.Text = "0,00"
        AmountInCurrency.Text = "0,00"
        NetTransferred.Text = "0,00"
        Bankcharges.Text = "0,00"
        received.Text = "0,00"
        NetTransferred.Text = "0,00"

        Numerotransazione_C.Text = ""
        Numerotransazione_S.Text = ""
        Numerotransazione_DC.Text = ""

        NumeroTransazioneGcC.Text = ""
        NumeroTransazioneGcS.Text = ""

        Bankcharges.Text = "0,00"
        CambiatiInforEuro.Text = FormatNumber(0, 2)
        DiffCambioCambiati.Text = FormatNumber(0, 2)
        Command1.Enabled = False
        DcSpese.Text = "Seleziona"
        C_SedeAmm = 0
        C_SedeAmm1 = 0
        C_ContoSpese_C = 0
        DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)

    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Choosing the first currency also sets the second one (C_ValutaC) to the same id and shows
    ''' its description in DataCombo2, so both sides start in one currency.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        C_ValutaSC = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

        If Not IsNt(C_ValutaSC) Then
            C_ValutaC = C_ValutaSC
            If Not IsNt(C_ValutaC) Then

                DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
            End If
            AmountInCurrency.Focus()

        End If

    End Sub

    Private Sub DataCombo1_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        With DataCombo1
            DataCombo1.Select(0, Len(DataCombo1.Text))
        End With
    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Tab keeps focus on this combo. Enter applies the same currency copy as a committed
        ' selection.
        If KeyAscii = 9 Then

            DataCombo1.Focus()
        ElseIf KeyAscii = 13 Then

            If Not IsNt(C_ValutaSC) Then

                C_ValutaC = C_ValutaSC
                If Not IsNt(C_ValutaC) Then

                    DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
                End If

                If Not IsNt(C_ValutaSC) Then
                    DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
                End If

                AmountInCurrency.Focus()

            End If

        End If
    End Sub


    ''' <summary>
    ''' F8 fills both project combos with the open projects (chiuso 0 or null) whose short title
    ''' contains the typed text. F9 fills them with all projects, closed ones included. In both
    ''' cases the counterpart project's title is then restored and selected.
    ''' </summary>
    Private Sub DcProgetto1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The base query has no where clause, so the filter is added with where.
            If InStr(1, sql, "where") <> 0 Then
                sql = sql + vbCrLf + " and "
            Else
                sql = sql + vbCrLf + " where "
            End If

            ' The typed text goes through Controlla_Likestringa before it is placed inside the
            ' LIKE pattern.
            sql = sql & vbCrLf & " titolobreve like '%" + Controlla_Likestringa(DcProgetto1.Text) & "%' "
            sql = sql + vbCrLf + "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")


            On Error Resume Next
            On Error Resume Next

            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)

            With DcProgetto1
                .Select(0, Len(.Text))
            End With

        End If

        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then

            sql = "Select id,titolobreve from progetti"


            sql = sql + vbCrLf + "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            On Error Resume Next
            On Error Resume Next

            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)

            With DcProgetto1

                .Select(0, Len(.Text))
            End With

        End If

    End Sub


    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        With Descrizione
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter or Tab, focus moves to the counterpart project only when a description has been
    ''' typed. Otherwise it stays here.
    ''' </summary>
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            If Not IsNt(Descrizione.Text) Then
                DcProgetto1.Focus()
                GoTo uscita
            Else
                GoTo uscita
            End If

        End If
uscita:
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' The difference is computed only once a second currency is chosen (not the "Seleziona"
    ''' placeholder) and a gross amount is present. Otherwise focus is sent back to the missing
    ''' field.
    ''' </summary>
    Private Sub DiffCambioCambiati_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DiffCambioCambiati.Enter


        If IsNt(DataCombo2.Text) Then
            DataCombo2.Focus()
            Exit Sub
        Else
            If DataCombo2.Text = "Seleziona" Then
                DataCombo2.Focus()
                Exit Sub
            End If
        End If

        If IsNt(Grossbirr.Text) Then
            Grossbirr.Focus()
            Exit Sub
        End If


        ' Rate = gross / euro amount, rounded to 6 digits. For example, 10000 / 250 gives
        ' 40,000000. With no or a zero euro amount the rate is 1.
        If IsNt(CambiatiInforEuro.Text) OrElse CDbl(CambiatiInforEuro.Text) = 0 Then
            ExchangeRate_C.Text = FormatNumber(1, 6)
        Else
            ExchangeRate_C.Text = FormatNumber(System.Math.Round(CDbl(Grossbirr.Text) / CDbl(CambiatiInforEuro.Text), 6), 6)
        End If

        ' With no net amount, the euro amount is taken as net, which makes the difference 0,00.
        If IsNt(NetTransferred.Text) Then
            NetTransferred.Text = CambiatiInforEuro.Text
        End If

        If Not IsNt(NetTransferred.Text) Then
            ' Difference = net transferred minus euro amount. For example, net 260 and euro 250
            ' give 10,00, and net 240 gives -10,00.
            DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
        Else
            DiffCambioCambiati.Text = FormatNumber(0, 2)
        End If

        With DiffCambioCambiati
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter or Tab a numeric difference is normalised with ControllaVirgola and shown with two
    ''' decimals. Non-numeric text is left as typed, and focus moves to the bank charges either way.
    ''' </summary>
    Private Sub DiffCambioCambiati_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DiffCambioCambiati.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            If IsNumeric(DiffCambioCambiati.Text) Then

                If IsNt(DiffCambioCambiati.Text) Then
                    DiffCambioCambiati.Text = FormatNumber(0, 2)
                Else
                    ControllaVirgola(DiffCambioCambiati.Text)
                    DiffCambioCambiati.Text = FormatNumber(DiffCambioCambiati.Text, 2)
                End If
            End If
            Bankcharges.Focus()
        End If
uscita:
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
