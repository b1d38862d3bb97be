' Drives the keyboard and selection flow of a headquarters transfer entry form, plus its save and
' delete buttons. The site, administrative-site and currency pickers store their ids in C_SedeC,
' C_SedeAmm and C_Valuta_2_C, reload their display text from the elencosedi and valute tables, and
' move focus on toward the amount fields. Command1 checks those ids, dates and amounts, then runs
' the posting routines and SalvaTrasfRicevuti and SalvaRiga. It then records the transaction
' numbers in partitadoppiaCollegate, clears the form and may close it. Command2 deletes the
' postings before the Transfershq row, and keeps the row if any posting is still there.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class Transferhq_IE
	Inherits System.Windows.Forms.Form

    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter (13) and Tab (9) are consumed so the key does not reach the control; other keys
        ' type normally.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            ' When IsNt holds for C_SedeAmm but not for C_SedeC, the administrative site takes the
            ' site's id, so the two match unless the user picks another.
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If
            If Not IsNothing.IsNt(C_SedeC) Then
                ' Both texts are reloaded as the city looked up by idsede in elencosedi, which
                ' overwrites whatever was typed.
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
                ' Focus goes to the administrative-site picker only when Funzioni.UsaSedeAmm is
                ' set; otherwise it jumps straight to the currency picker DataCombo3.
                If Funzioni.UsaSedeAmm Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo3.Focus()
                End If
            End If

        End If
    End Sub

    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        ' A commit with no selected value leaves C_SedeAmm and the frames untouched.
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        ' Frame4 and Frame5 are enabled once an administrative site is set, either here or on
        ' Enter/Tab in the KeyPress handler.
        Frame4.Enabled = True

        Frame5.Enabled = True
        DataCombo3.Focus()
    End Sub

    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC
        End If
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ' Selecting the whole text lets the next keystroke replace it.
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub

    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            ' Enter or Tab while IsNt holds for C_SedeAmm leaves the frames as they are and keeps
            ' focus here.
            If Not IsNothing.IsNt(C_SedeAmm) Then
                Frame4.Enabled = True

                Frame5.Enabled = True
                DataCombo3.Focus()
            End If
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' The checks run in order and stop at the first failure, focusing the field to correct;
        ' nothing is written until all of them pass.
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If
        ' An invalid balance date also sends focus back to Iddate.
        If Not IsDate(IdDataBilancio.Text) Then
            Iddate.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_SedeC) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_progetto_Crendiconto_C) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_ContoBanca_C) Then
            DCBanca1.Focus()
            Exit Sub
        End If
        ' ControllaDate gets the balance date, the transaction date, the project and
        ' Sede_Passaggio; a False result shows S_WrongDate and stops the save.
        If Funzioni_datadefinitiva.ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
            Iddate.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_ContoTransfers_C) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        ' An expense account is demanded only when the bank charges field is not IsNt.
        If IsNothing.IsNt(C_ContoSpese_C) And Not IsNothing.IsNt(Bankcharges.Text) Then
            DcSpese.Focus()
            Exit Sub
        End If
        ' Likewise, an exchange-difference account is demanded only when DiffCambioCambiati holds
        ' something.
        If Not IsNothing.IsNt(DiffCambioCambiati.Text) And IsNothing.IsNt(C_ContoDiffC) Then
            DcDCambio.Focus()
            Exit Sub
        End If
        ' When F_UsaContatto is true for the bank account and no contact is set, C_Contatto is set
        ' to 0 and focus moves to DCDestin so one can be picked.
        If F_UsaContatto(C_ContoBanca_C) And IsNothing.IsNt(C_Contatto) Then
            C_Contatto = 0
            DCDestin.Focus()
            Exit Sub
        End If
        ' An administrative site still unset at save time falls back to C_SedeC before any posting
        ' is written.
        If IsNothing.IsNt(C_SedeAmm) Then
            C_SedeAmm = C_SedeC
        End If
        TblInput3 = "TransfersHQ"
        If Funzioni_datadefinitiva.ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
            Iddate.Focus()
            Exit Sub
        End If
        If Not IsNumeric(ExchangeRate.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            ExchangeRate.Focus()
            Exit Sub
        End If
        If Not IsNumeric(NetTransferred.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If Not IsNumeric(NetTransferred.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DataCombo3.Focus()
            Exit Sub
        End If
        If Not IsNumeric(grossbirr.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            grossbirr.Focus()
            Exit Sub
        End If
        If Not IsNumeric(received.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            received.Focus()
            Exit Sub
        End If
        ' A currency id of 0 means nothing was committed in DataCombo3.
        If C_Valuta_2_C = 0 Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DataCombo3.Focus()
            Exit Sub
        End If
        ' The received-transfer postings divide by the converted amount, ticked or not.
        If Not IsNumeric(CambiatiInforEuro.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            CambiatiInforEuro.Focus()
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' When Check3 is ticked, InvertiSegno runs before the postings; after the save, a ticked
        ' Check3 is cleared and the form closes.
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
            InvertiSegno()
        End If
        AggLgg_Trasf_Ricevuti()


        ' With Option Strict Off, adding 0 turns each text into a number, e.g. NetTransferred 1000
        ' and CambiatiInforEuro 950 give 50; the exchange-difference postings run only when Check1
        ' is ticked and IsNt does not hold for that difference.
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked AndAlso Not IsNothing.IsNt(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0)) Then

            Aggiorna_LggDiffCambiTransfers()


        End If
        ' The link record below reads Numerotransazione.Text and NumeroTransazioneDC as they stand
        ' after these calls, before both are reset.
        SalvaTrasfRicevuti()
        SalvaRiga()


        Call Close_rrcd()
        ' One partitadoppiaCollegate row per transaction number and site is opened under a
        ' pessimistic lock; if none exists, a new one is added, tagged with the site and the form
        ' name cut to 100 characters.
        With rrcd1
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where numerotransazione = " & CDbl(Numerotransazione.Text)
            sql = sql & vbCrLf & " and  idsede = " & Sede_Passaggio
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields.Item("idsede").Value = Sede_Passaggio
                .Fields.Item("Form").Value = VB.Left(Me.Name, 100)
            End If
            ' All four numbers are zeroed before refilling, so an existing row keeps no earlier
            ' value; NumeroTransazione2 and NumeroTransazione3 stay 0 here.
            .Fields.Item("numerotransazione").Value = 0
            .Fields.Item("NumeroTransazione1").Value = 0
            .Fields.Item("NumeroTransazione2").Value = 0
            .Fields.Item("NumeroTransazione3").Value = 0
            If Not IsNothing.IsNt(Numerotransazione.Text) Then .Fields.Item("numerotransazione").Value = Numerotransazione.Text
            If Not IsNothing.IsNt(NumeroTransazioneDC) Then .Fields.Item("NumeroTransazione1").Value = NumeroTransazioneDC
            .Update()
            .Close()
        End With
        ' The ids and fields are reset for a new entry; the amount fields get the text 0,00,
        ' written with a comma as decimal separator.
        Numerotransazione.Text = 0
        NumeroTransazioneDC = 0
        Id_Transferhq = 0
        Me.Cursor = System.Windows.Forms.Cursors.Default

        C_Contatto = Nothing
        DCDestin.Text = ""
        DiffCambioCambiati.Text = ""
        CambiatiInforEuro.Text = ""
        DcDCambio.Text = ""
        IdDataBilancio.Text = ""
        grossbirr.Text = "0,00"
        NetTransferred.Text = "0,00"
        ExchangeRate.Text = "0,00"
        NetTransferred.Text = "0,00"

        Bankcharges.Text = "0,00"

        received.Text = "0,00"

        DiffCambioCambiati.Text = "0,00"
        CambiatiInforEuro.Text = "0,00"
        N_Badge = ""
        Label4.Visible = False
        DCDestin.Visible = False
        C_ContoDiffC = 0
        Inserimento = False
        ' Depending on which other form IsLd reports, this form closes; with Find_error_badge it
        ' stays open and the remaining checks are skipped.
        If IsLd("Find_error") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("Find_error_badge") Then
            Exit Sub
        End If
        If IsLd("MovimentiFiltri_Pd") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("movimenti_contiNR") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("e_Transferhq") Then
            Me.Close()
            Exit Sub
        End If
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
            Me.Close()
            Exit Sub
        End If
        If IsLd("movimentisal") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("correzione_contabilità") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("MovimentiFiltri_Pd") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("movimenti_contabilità_Cerca") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("movimentisal") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("e_Transferhq") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("movimentiBadge_filtra") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("movimenti_Badge") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("movimenti_mastri_trasf") Then
            Me.Close()
            Exit Sub
        End If
        If IsLd("i_partita_doppiaAmantiXls") Then
            Me.Close()
            Exit Sub
        End If
    End Sub

    Private Sub Command1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Enter
        ' When no contact or badge is set yet and F_UsaBadge is true for the expense or
        ' exchange-difference account, the recipient picker is shown, filled by CaricaDonor and
        ' focused.
        If IsNothing.IsNt(C_Contatto) Or IsNothing.IsNt(N_Badge) Then
            If Not IsNothing.IsNt(C_ContoSpese_C) Then
                If F_UsaBadge(C_ContoSpese_C) Then
                    Label14.Visible = True
                    DCDestin.Visible = True
                    DCDestin.Enabled = True
                    CaricaDonor()
                    DCDestin.Focus()
                End If
            End If
            ' The two accounts are checked separately, so the picker can be loaded twice when both
            ' use badges.
            If Not IsNothing.IsNt(C_ContoDiffC) Then
                If F_UsaBadge(C_ContoDiffC) Then
                    Label14.Visible = True
                    DCDestin.Visible = True
                    DCDestin.Enabled = True
                    CaricaDonor()
                    DCDestin.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Deleting needs a loaded record, the same date and project checks as saving, the
        ' AB_Cancella permission and a Yes to the confirmation.
        If IsNothing.IsNt(Id_Transferhq) Then Exit Sub
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If
        If Not IsDate(IdDataBilancio.Text) Then
            Iddate.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_progetto_Crendiconto_C) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        If AB_Cancella = False Then MsgBox(S_NonAutorizzato) : Exit Sub
        If Funzioni_datadefinitiva.ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        Dim Tr As Double
        Dim si As Double

        If Not IsNothing.IsNt(Numerotransazione.Text) And Not IsNothing.IsNt(Sede_Passaggio) Then
            ' CancellaPn shows its own refusals and passes over its own errors, so the postings
            ' are looked up again: while any is left, the Transfershq row below is kept.
            On Error Resume Next


            Tr = CDbl(Numerotransazione.Text)
            si = Sede_Passaggio
            CancellaPn(Tr, si)
            Dim Rimaste As New ADODB.Command
            Rimaste.ActiveConnection = cn
            Rimaste.CommandText = "select count(*) from partitadoppia where numerotransazione = ? and idsede = ?"
            Rimaste.Parameters.Append(Rimaste.CreateParameter("tr", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , Tr))
            Rimaste.Parameters.Append(Rimaste.CreateParameter("si", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , si))
            If Rimaste.Execute().Fields(0).Value <> 0 Then Exit Sub


        End If
        ' This point is also reached when the transaction number or site is unset, in which case
        ' no postings are looked up.
        TblInput = "delete from Transfershq where id=" & Id_Transferhq
        EseguiSqlComm(TblInput)
        Call Close_rrcd()
        Me.Close()

    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
    Private Sub DataCombo3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.Enter
        ' An error from the lookup is ignored, and the text stays as it was.
        On Error Resume Next
        DataCombo3.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta_2_C)
        With DataCombo3
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        ' This is the currency id that Command1 rejects when it is 0.
        C_Valuta_2_C = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        grossbirr.Focus()
    End Sub

    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter or Tab only moves on to the gross amount; typed text alone does not change
        ' C_Valuta_2_C.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            grossbirr.Focus()
        End If
    End Sub

    Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave

    End Sub
End Class
