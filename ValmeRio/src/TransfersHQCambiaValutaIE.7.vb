' Records an exchange transfer between two sides and then links the resulting transaction numbers
' in the partitadoppiaCollegate table. Key and selection handlers on the site, administrative-site
' and currency combos fill shared form state (C_SedeAmm, C_SedeAmm1, C_ValutaSC, C_ValutaC). Those
' values default from one another, and several handlers refresh the display through Visualizza.
' Command1_Click checks that state and the amount boxes, then calls the posting routines in a
' fixed order: first the Scarica routines with negated amounts, then the Carica, row and storni
' routines with positive amounts. Whether posting succeeds or fails, Azzera then clears the entry
' fields, but the second project selection is kept.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class TransfersHQCambiaValutaIE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' NumeroTransazioneGcS and NumeroTransazioneGcC are written to NumeroTransazione1 and
    ''' NumeroTransazione3 of the linked record; when left empty they take the values of
    ''' Numerotransazione_S and Numerotransazione_C.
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
    ''' Enter (13) or Tab (9) confirms the site; an empty administrative site defaults to C_SedeC,
    ''' and its city is looked up in elencosedi by idsede.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNothing.IsNt(C_SedeAmm) = True And IsNothing.IsNt(C_SedeC) = False Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            ' Focus then goes to the administrative-site combo only when Funzioni.UsaSedeAmm() is
            ' true; otherwise that step is skipped and the currency combo gets focus.
            If IsNothing.IsNt(C_SedeC) = False Then
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If Funzioni.UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo1.Focus()
                End If
                Visualizza()
            End If
        End If
    End Sub
    Private Sub ComboSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSede.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        ' Shift is compared with False, which converts to 0, so F4 opens the filter only when no
        ' modifier is held.
        If KeyCode = System.Windows.Forms.Keys.F4 And Shift = False Then VisualizzaFiltra()
    End Sub
    Private Sub ComboSede_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Leave
        Visualizza()
    End Sub
    ''' <summary>
    ''' SelectedValue is Nothing when nothing from the list was committed; exiting then keeps the
    ''' previous C_SedeAmm instead of clearing it.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        Visualizza()
        DataCombo1.Focus()
    End Sub
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        With ComboSedeAmm
            ' Selecting the whole text lets the next keystroke replace the site name rather than
            ' append to it.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' On confirm the displayed text is rebuilt from C_SedeAmm, so typed text that was
            ' never committed is replaced by the stored site's city.
            If IsNothing.IsNt(C_SedeAmm) = False Then ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            Visualizza()
            DataCombo1.Focus()
        End If
    End Sub
    Private Sub ComboSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSedeAmm.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        If KeyCode = System.Windows.Forms.Keys.F4 And Shift = False Then VisualizzaFiltraAmm()
    End Sub
    ''' <summary>
    ''' Unlike the first administrative combo, this one does not call Visualizza; it only stores
    ''' C_SedeAmm1 and moves to the second currency combo.
    ''' </summary>
    Private Sub ComboSedeAmm1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm1.SelectionChangeCommitted
        If ComboSedeAmm1.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm1 = ComboSedeAmm1.SelectedValue
        ComboSedeAmm1.Text = ComboSedeAmm1.GetItemText(ComboSedeAmm1.SelectedItem)
        DataCombo2.Focus()
    End Sub
    Private Sub ComboSedeAmm1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm1.Enter
        With ComboSedeAmm1
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ComboSedeAmm1_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' When the second administrative site is empty it defaults to C_SedeCompetenza_C,
            ' mirroring how the first one defaults to C_SedeC.
            If IsNothing.IsNt(C_SedeAmm1) = True And IsNothing.IsNt(C_SedeCompetenza_C) = False Then
                C_SedeAmm1 = C_SedeCompetenza_C
                ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            End If
            DataCombo2.Focus()
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error Resume Next
        If IsDate(Iddate.Text) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        ' A difference-on-exchange account is required only when DiffCambioCambiati holds a value.
        If IsNothing.IsNt(C_ContoDiffC) = True And IsNothing.IsNt(DiffCambioCambiati.Text) = False Then
            MsgBox(S_WarnAccMissing, MsgBoxStyle.Critical)
            DcDCambio.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(C_ProgettoRendiconto) = True Then
            MsgBox(S_WarnCodeMissing, MsgBoxStyle.Critical)
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_progetto_Crendiconto_C) = True Then
            MsgBox(S_WarnCodeMissing, MsgBoxStyle.Critical)
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_ContoTransfers) = True Then
            MsgBox(S_WarnAccMissing, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_contobanca) = True Then
            MsgBox(S_WarnAccMissing, MsgBoxStyle.Critical)
            DCBanca1.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_ContoBanca_C) = True Then
            MsgBox(S_WarnAccMissing, MsgBoxStyle.Critical)
            DCBanca1.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(Descrizione.Text) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Descrizione.Focus()
            Exit Sub
        End If

        Id_progetto = C_ProgettoRendiconto
        ' Both projects must accept the transaction date for the global site; the same date is
        ' passed as both bounds of the range.
        If Funzioni_datadefinitiva.ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        If Funzioni_datadefinitiva.ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        ' A zero rate is rejected along with non-numeric text, so each side's rate is a usable
        ' nonzero number.
        If (Not IsNumeric(ExchangeRate.Text)) Or CDbl(ExchangeRate.Text) = 0 Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            AmountInCurrency.Focus()
            Exit Sub
        End If


        If (Not IsNumeric(ExchangeRate_C.Text)) Or CDbl(ExchangeRate_C.Text) = 0 Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            AmountInCurrency.Focus()
            Exit Sub
        End If


        If (Not IsNumeric(NetTransferred.Text) = True) Or IsNothing.IsNt(NetTransferred.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            NetTransferred.Focus()
            Exit Sub
        End If

        If (Not IsNumeric(NetTransferred.Text) = True) Or IsNothing.IsNt(NetTransferred.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            NetTransferred.Focus()
            Exit Sub
        End If


        ' Bank charges need an expense account; with no charges entered, C_ContoSpese_C may stay
        ' empty.
        If (IsNothing.IsNt(Bankcharges.Text) = False) And IsNothing.IsNt(C_ContoSpese_C) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DcSpese.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(C_ValutaSC) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DataCombo1.Focus()
            Exit Sub
        End If
        If (Not IsNumeric(grossbirr.Text) = True) Or IsNothing.IsNt(grossbirr.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            grossbirr.Focus()
            Exit Sub
        End If
        If (Not IsNumeric(received.Text) = True) Or IsNothing.IsNt(received.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            received.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(C_ValutaC) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        If IsNothing.IsNt(C_ValutaC) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        If IsNothing.IsNt(C_ValutaSC) Then C_ValutaSC = C_ValutaSC
        ' Both currency ids must be numeric, so text typed into a currency combo without a
        ' committed selection stops here.
        If (Not IsNumeric(C_ValutaC)) Or (Not IsNumeric(C_ValutaSC)) Then
            MsgBox(S_SelCurr, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        ' Adding 0 turns the box text into a number under Option Strict Off, e.g. "1500,00" + 0
        ' gives 1500 where comma is the decimal separator.
        If IsNothing.IsNt(Importo_cambiato) Then Importo_cambiato = AmountInCurrency.Text + 0
        If IsNothing.IsNt(Parziale_Euro_Cambiato) Then Parziale_Euro_Cambiato = NetTransferred.Text + 0
        ' From here on any error jumps to ERR1, so a failure partway through posting still reaches
        ' the cleanup and the reset.
        On Error GoTo ERR1


        ' The two amounts are negated for the Scarica routines, e.g. 1500 becomes -1.500,00 in a
        ' comma-decimal culture; FormatNumber output follows the current culture.
        AmountInCurrency.Text = FormatNumber(AmountInCurrency.Text * -1, 2)
        NetTransferred.Text = FormatNumber(NetTransferred.Text * -1, 2)
        AggLgg_CambioScarica()
        Salva_Scarica()

        ' Negating again restores the positive amounts, e.g. -1.500,00 back to 1.500,00, before
        ' the Carica, row and storni routines run; this relies on the formatted text parsing back
        ' in the same culture.
        AmountInCurrency.Text = FormatNumber(AmountInCurrency.Text * -1, 2)
        NetTransferred.Text = FormatNumber(NetTransferred.Text * -1, 2)
        AggLgg_CambioCarica()
        SalvaRiga()
        SalvaRigaS()
        SalvaRigaOneri()

        AggLgg_DiffCambi()
        Salva_Carica()
        AggLgg_CambioStorni()

        ' Close_rrcd runs before rrcd1 is reopened below on partitadoppiaCollegate.
        Close_rrcd()

        ' Inserisco nella tabella partita doppia collegate

        If IsNothing.IsNt(NumeroTransazioneGcS.Text) Then NumeroTransazioneGcS.Text = Numerotransazione_S.Text
        If IsNothing.IsNt(NumeroTransazioneGcC.Text) Then NumeroTransazioneGcC.Text = Numerotransazione_C.Text

        sql = "select * from partitadoppiaCollegate"
        ' A keyset cursor with pessimistic locking is opened only to append one row, so the select
        ' reads the whole table.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd1.AddNew()

        ' The form name is cut to 100 characters before being stored in the Form column.
        rrcd1.Fields("Form").Value = VB.Left(Me.Name, 100)
        ' All four numbers start at 0 so that an empty box stores 0 rather than an empty value;
        ' each is overwritten only when its box has text.
        rrcd1.Fields("numerotransazione").Value = 0
        rrcd1.Fields("NumeroTransazione1").Value = 0
        rrcd1.Fields("NumeroTransazione2").Value = 0
        rrcd1.Fields("NumeroTransazione3").Value = 0

        If IsNothing.IsNt(Numerotransazione_S.Text) = False Then rrcd1.Fields("numerotransazione").Value = Numerotransazione_S.Text

        If IsNothing.IsNt(NumeroTransazioneGcS.Text) = False Then rrcd1.Fields("NumeroTransazione1").Value = NumeroTransazioneGcS.Text

        If IsNothing.IsNt(Numerotransazione_C.Text) = False Then rrcd1.Fields("NumeroTransazione2").Value = Numerotransazione_C.Text

        If IsNothing.IsNt(NumeroTransazioneGcC.Text) = False Then rrcd1.Fields("NumeroTransazione3").Value = NumeroTransazioneGcC.Text

        rrcd1.Fields("idsede").Value = Id_SedeGlobale
        rrcd1.Update()
        rrcd1.Close()

        E_UpdateDataFattura()
' Success and error both end here, so Azzera clears the entries even after a failed posting.
l0:

        Azzera()
        Exit Sub
ERR1:
        MsgBox(Err.Description)
        ' A row still pending from AddNew is cancelled before closing, so a half-filled linked
        ' record is not saved.
        If rrcd1.State = ObjectStateEnum.adStateOpen AndAlso rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        Close_rrcd()
        Resume l0
    End Sub
    ''' <summary>
    ''' Clears the amounts, transaction numbers, administrative sites and expense account, and
    ''' disables Command1. C_progetto_Crendiconto_C is not reset, so the second project's title is
    ''' reloaded and stays selected for the next entry.
    ''' </summary>
    Private Sub Azzera()


        C_Contatto = 0
        Iddate.Text = ""
        grossbirr.Text = "0,00"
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

        DcProgetto1.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' Choosing the first currency also sets C_ValutaC to the same id and shows it in DataCombo2,
    ''' so both sides use one currency unless the second is changed afterwards.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        C_ValutaSC = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        If IsNothing.IsNt(C_ValutaSC) = False Then
            C_ValutaC = C_ValutaSC
            If IsNothing.IsNt(C_ValutaC) = False Then
                DataCombo2.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaC)
            End If
            AmountInCurrency.Focus()
        End If
    End Sub

    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        With DataCombo1
            .Select(0, Len(DataCombo1.Text))
        End With
    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Tab keeps focus on this combo; only Enter applies the currency and moves on to the
        ' amount.
        If KeyAscii = 9 Then
            DataCombo1.Focus()
        ElseIf KeyAscii = 13 Then
            If IsNothing.IsNt(C_ValutaSC) = False Then
                C_ValutaC = C_ValutaSC
                If IsNothing.IsNt(C_ValutaC) = False Then DataCombo2.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaC)

                If IsNothing.IsNt(C_ValutaSC) = False Then
                    ' The text is reloaded from the valute table by id so the combo shows the
                    ' stored description of C_ValutaSC.
                    DataCombo1.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaSC)
                End If
                AmountInCurrency.Focus()
            End If
        End If
    End Sub

    Private Sub DcProgetto1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        ' F8 reloads both project combos with titles containing the typed text, and only projects
        ' where chiuso is 0 or null; F9 reloads every project ordered by title, closed ones
        ' included.
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = False Then


            sql = "Select id,titolobreve from progetti"
            ' The base query has no where clause, so the filter is added with " where ".
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto1.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            Call CaricaValoriControlli.CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            Call CaricaValoriControlli.CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            On Error Resume Next
            On Error Resume Next
            ' After the reload the text is set back to the title of C_progetto_Crendiconto_C, so
            ' the typed filter text does not remain as the selection.
            DcProgetto1.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            With DcProgetto1
                .Select(0, Len(.Text))
            End With
        End If
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = False Then

            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            Call CaricaValoriControlli.CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            Call CaricaValoriControlli.CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            On Error Resume Next
            On Error Resume Next
            DcProgetto1.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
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

    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case 9, 13
                ' Tab or Enter moves to the project combo only when a description has been
                ' entered; with an empty description focus stays here.
                If IsNothing.IsNt(Descrizione.Text) = False Then DcProgetto1.Focus()
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub


End Class
