' Handles data entry on a form for recording an advance. The user picks a contact, date, project,
' description, currency and amount, and Enter or Tab moves focus from field to field. Handlers
' keep each choice in shared variables (PD_Contatto, N_Badge, PD_Val, PD_ProgR and others).
' AECommand1_Click checks those variables, calls AEAggiorna_Lgg, then clears most of them for the
' next entry. F3, F8 and F9 on the contact combo open another form or reload the contact list, and
' AECarica_Conti fills the AEDCBItem account combo.
Option Strict Off
Option Explicit On
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the chosen contact id. When IsNt does not hold for it, the handler fetches the badge
    ''' with F_Badge and moves on to the account combo.
    ''' </summary>
    Private Sub AEDCContatti_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles AEDcContatti.SelectionChangeCommitted
        If AEDcContatti.SelectedValue Is Nothing Then Exit Sub
        PD_Contatto = CInt(AEDcContatti.SelectedValue)
        AEDcContatti.Text = AEDcContatti.GetItemText(AEDcContatti.SelectedItem)
        ' In a single-line If, every statement after the colon is conditional, so focus moves only
        ' when a contact is set.
        If Not IsNt(PD_Contatto) Then N_Badge = F_Badge(PD_Contatto) : AEDCBItem.Focus()
    End Sub
    Private Sub AEDCContatti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles AEDcContatti.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.Shift
        ' eventArgs.Shift is a Boolean, and converting it to Integer gives 0 for False and -1 for
        ' True, so Shift = 0 means the Shift key is not held.
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            ' F3 acts only on typed text other than the "Seleziona" placeholder. It clears the
            ' contact and supplier ids, sets RipetiAE, opens "anagrafica" and hides this form.
            If Not IsNt(AEDcContatti.Text) And AEDcContatti.Text <> "Seleziona" Then
                Cursor = Cursors.WaitCursor
                PD_Contatto = 0 : Id_Fornitore = 0
                RipetiAE = True
                TreatForms.LoadForm("anagrafica", True)
                Me.Hide()
                Cursor = Cursors.Default
            End If
        End If
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            ' The same cleaned fragment is matched against the name, the badge and the joined
            ' "name badge" text, so input spanning both, such as "Alpha 12", still finds the row.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(AEDcContatti.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(AEDcContatti.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(AEDcContatti.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            ' Stays in force until the handler returns, so any runtime error here or in the F9
            ' block is skipped and execution goes on with the next statement.
            On Error Resume Next
            CaricaCB(AEDcContatti, sql, "nomesocietà", "idcontatto")
            ' After the list reloads, the text is set back to the current contact's display string
            ' so the visible text matches PD_Contatto.
            If Not IsNt(PD_Contatto) Then AEDcContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
        End If
        ' F9 runs the same query with no filter, listing every contact.
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            On Error Resume Next
            CaricaCB(AEDcContatti, sql, "nomesocietà", "idcontatto")
            If Not IsNt(PD_Contatto) Then AEDcContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
        End If
    End Sub

    Private Sub AEDCContatti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AEDcContatti.Enter
        On Error Resume Next
        ' Shows the current contact's display text, then selects all of it so typing replaces it.
        If Not IsNt(PD_Contatto) Then AEDcContatti.Text = CaricaValore("contatti", "NomeSocietà +' '+Badge", "idcontatto", PD_Contatto)
        AEDcContatti.Select(0, Len(AEDcContatti.Text))
    End Sub
    Private Sub AEDCContatti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AEDcContatti.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        ' 13 is Enter and 9 is Tab. Setting Handled stops the default key processing. Focus
        ' advances only once a contact is set.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(PD_Contatto) Then N_Badge = F_Badge(PD_Contatto) : AEDCBItem.Focus()
        End If
    End Sub
    Private Sub AECommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AECommand1.Click
        '*******************************************************************************************************************************
        '* Inserisce le registraz in contabilita                                                                                       *
        '*******************************************************************************************************************************
        If Not IsDate(AEIddate.Text) Then
            ' Checks run in order, and the first failure focuses its field and exits. Some
            ' failures set Errore without any message.
            AEIddate.Focus() : Exit Sub
        ElseIf IsNt(PD_ProgR) Then : AEDcProgettoL.Focus() : Exit Sub
        End If

        If IsNt(PD_ContoBanca) Then Errore = True : Exit Sub
        If F_UsaBadge(PD_ContoBanca) And IsNt(N_Badge) Then Errore = True : AEDcContatti.Focus() : Exit Sub
        If IsNt(AEDescription.Text) Then AEDescription.Focus() : Exit Sub
        '_____________________________________________________________________________________________________________________________
        '-----------------------------------Data scrittura
        If Not ControllaDate(CDate(AEIddate.Text), CDate(AEIddate.Text), PD_ProgR, Id_SedeGlobale) Then MsgBox(S_WrongDate(), MsgBoxStyle.Critical) : AEIddate.Focus() : Exit Sub
        If Not IsNumeric(AEGrossbirr.Text) Then MsgBox(S_WrongData()) : AEGrossbirr.Focus() : Exit Sub
        If IsNt(PD_Val) Then MsgBox(S_WrongData()) : AEDataCombo3.Focus() : Exit Sub
        If IsNt(AEGrossbirr.Text) Then MsgBox(S_WrongData()) : AEGrossbirr.Focus() : Exit Sub
        ' Project ids above 10000001 take their site from Sede_progetto. For other ids PD_SedeCom
        ' must already be set, or the check two lines down exits.
        If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then PD_SedeCom = Sede_progetto(PD_ProgR)
        If IsNt(PD_Ccassa) Then Errore = True : Exit Sub
        If IsNt(PD_SedeCom) Then Errore = True : Exit Sub
        ' The bank account and the cash account must differ.
        If PD_ContoBanca = PD_Ccassa Then Errore = True : Exit Sub
        Cursor = Cursors.AppStarting
        ' Errore is cleared before AEAggiorna_Lgg so that its value afterwards comes from that
        ' call.
        AENrMov.Text = 0 : Errore = False : AEAggiorna_Lgg() : Cursor = Cursors.Default
        If Errore Then Exit Sub
        ' PD_SedeAmm keeps Id_SedeGlobale only when that value is above 1. Otherwise it stays 0.
        PD_ProgR = 0 : PD_SedeCom = 0 : PD_SedeAmm = 0 : If Id_SedeGlobale > 1 Then PD_SedeAmm = Id_SedeGlobale
        PD_Val = 0
        AEGrossbirr.Text = "0,00"
        ' The number in AENrMov after the update is copied to LastNrPn before AENrMov is cleared,
        ' so the last number stays visible.
        LastNrPn.Text = AENrMov.Text : AENrMov.Text = "" : PD_Contatto = 0 : N_Badge = ""
        ViewTabPage7()
        AEIddate.Focus()
    End Sub

    Private Sub AEDataCombo3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles AEDataCombo3.SelectionChangeCommitted
        If AEDataCombo3.SelectedValue Is Nothing Then Exit Sub
        ' With Option Strict Off, the selected value is converted implicitly when it is assigned.
        PD_Val = AEDataCombo3.SelectedValue
        AEDataCombo3.Text = AEDataCombo3.GetItemText(AEDataCombo3.SelectedItem)
        AEGrossbirr.Focus()
    End Sub

    Private Sub AEDataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AEDataCombo3.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(PD_Val) Then
                AEGrossbirr.Focus()
            End If
        End If
    End Sub

    Private Sub AEDataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AEDataCombo3.Leave
    End Sub

    Private Sub AEDescription_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AEDescription.Enter
        If Not IsNt(PD_Contatto) Then AEDcContatti.Text = CaricaValore("contatti", "NomeSocietà +' '+Badge", "idcontatto", PD_Contatto)
        ' When a badge is set, the contact text is looked up by badge and overrides the lookup by
        ' id.
        If Not IsNt(N_Badge) Then AEDcContatti.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", N_Badge)
        ' For example, a contact shown as "Alpha 12" gives "Advance Alpha 12". The whole text is
        ' then selected so the user can overwrite it.
        AEDescription.Text = "Advance " & AEDcContatti.Text
        AEDescription.Select(0, Len(AEDescription.Text))
    End Sub

    Private Sub AEDescription_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AEDescription.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Focus moves to the currency only when the description is not empty.
            If Not IsNt(AEDescription.Text) Then AEDataCombo3.Focus()
        End If
    End Sub
    Private Sub AEGrossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AEGrossbirr.Enter
        AEGrossbirr.Select(0, Len(AEGrossbirr.Text))
    End Sub
    Private Sub AEGrossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AEGrossbirr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(AEGrossbirr.Text) Then
                ' A zero amount keeps focus on the field.
                If CDbl(AEGrossbirr.Text) = 0 Then
                    AEGrossbirr.Focus() : Exit Sub
                End If
                Dim Importo As String = AEGrossbirr.Text
                ControllaVirgola(Importo)
                ' Shows the value with two decimals, so for example 1500 becomes 1500 with two
                ' decimals and the current culture's separators.
                AEGrossbirr.Text = FormatNumber(Importo, 2)
                N_Badge = ""
                ' N_Badge is cleared first. If the account from F_AnticipiEspatriati uses badges,
                ' the Scegli_Badge panel opens to pick one; otherwise focus goes to the save
                ' button.
                If F_UsaBadge(F_AnticipiEspatriati()) Then
                    Scegli_Badge.Visible = True
                    Scegli_Badge.DCContatti.Focus()
                Else
                    AECommand1.Focus() : Exit Sub
                End If
            Else
                AEGrossbirr.SelectionStart = 0 : AEGrossbirr.SelectionLength = Len(AEGrossbirr.Text)
                AEGrossbirr.Focus()
            End If
        End If
    End Sub

    Private Sub AEIddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AEIddate.Enter
        If IsNt(AEIddate.Text) Then
            ' An empty date defaults to today, converted to text in the current culture's format.
            AEIddate.Text = Today
        End If
        AEIddate.Select(0, Len(AEIddate.Text))
    End Sub


    Private Sub AEIddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AEIddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNt(AEIddate.Text) Then Exit Sub
            Val_Data = AEIddate.Text
            Formatta_data(Val_Data, valida)
            ' If valida is false and Val_Data is empty, neither branch runs and focus stays on the
            ' field. A valid date is written back in its formatted form.
            If Not valida And Val_Data <> "" Then
                AEIddate.SelectionStart = 0 : AEIddate.SelectionLength = Len(AEIddate.Text)
                AEIddate.Focus() : Exit Sub
            ElseIf valida Then
                AEIddate.Text = Val_Data
                AEDcProgettoL.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the query for AEDCBItem. It lists the account from F_AnticipiEspatriati plus the
    ''' accounts matched by StringaFinCashLoco, and excludes IdChiave values ending in ".0" or
    ''' ".00".
    ''' </summary>
    Private Sub AECarica_Conti()
        Stringa = " and not (IdChiave Like '%.0')  and not (IdChiave Like '%.00')"

        Dim ContoCassa As Double = F_AnticipiEspatriati()

        AECombo3.Text = CaricaValore("conti", "nomeconto", "idconto", ContoCassa)

        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " conti.NomeConto"
        TblInput = TblInput & " FROM conti "
        TblInput = TblInput & " where "
        ' When IsNt holds for ContoCassa, the OR branch is left out and only the second group
        ' remains.
        If Not IsNt(ContoCassa) Then
            TblInput = TblInput & "( "
            TblInput = TblInput & " conti.idconto = " & ContoCassa
            TblInput = TblInput & ")  "
            TblInput = TblInput & " OR "
        End If
        TblInput = TblInput & "( "
        TblInput = TblInput & StringaFinCashLoco()
        ' Stringa follows the closing parenthesis. Because SQL binds AND tighter than OR, the
        ' exclusion applies only to the second group, so account ContoCassa is listed even if its
        ' IdChiave ends in ".00".
        TblInput = TblInput & ")  " & Stringa
        TblInput = TblInput & " ORDER BY  NomeConto"

        CaricaCB(AEDCBItem, TblInput, "nomeconto", "idconto")
        ' Shows the name of the cash account already saved in PD_Ccassa.
        If Not IsDBNull(PD_Ccassa) Then AEDCBItem.Text = CaricaValore("conti", "nomeconto", "idConto", PD_Ccassa)
    End Sub

End Class
