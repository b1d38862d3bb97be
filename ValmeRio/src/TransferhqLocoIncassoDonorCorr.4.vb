' Drives a form that records a transfer tied to a project, a bank account, a site and an optional
' contact. Its event handlers chain focus from the date field to the project, site, administrative
' site and currency combos, then from the bank account to the contact combo and on to Command1.
' State lives in shared variables such as C_ProgettoRendiconto, C_SedeCompetenza, C_SedeAmm,
' C_contobanca, C_Contatto, N_Badge and C_Valuta_2. Those are set by the selection handlers and
' read by Command1_Click, which checks them in a fixed order before calling Aggiorna_Lgg and then
' Salvataggio, and then closes the form.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class TransferhqLocoIncassoDonorCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the chosen project, enables both frames and routes focus by project id. Carica_Conti
    ''' runs only after ControllaDate accepts the date in either branch, so a rejected date leaves
    ''' the accounts unloaded.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The id is stored as text. With Option Strict Off, the numeric comparison below converts
        ' it implicitly.
        C_ProgettoRendiconto = DcProgetto.SelectedValue.ToString
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        Frame4.Enabled = True
        Frame5.Enabled = True
        ' Above this threshold the site comes from the project and ComboSede is locked. Below it
        ' the user picks the site, and both site combos may be enabled.
        If C_ProgettoRendiconto > 10000001.0# Then
            ' The same date is passed as both bounds, so a single day is checked against the
            ' project and Sede_Passaggio.
            If Not Funzioni_datadefinitiva.ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Iddate.Focus()
                Exit Sub
            End If
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            ' The administrative site is reset to the project's site here, replacing any earlier
            ' choice.
            C_SedeAmm = C_SedeCompetenza
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm Then
                ComboSedeAmm.Enabled = True
                ComboSede.Enabled = False
                ComboSedeAmm.Focus()
            Else
                ComboSedeAmm.Enabled = False
                DataCombo3.Focus()
            End If
        Else
            If Not Funzioni_datadefinitiva.ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Iddate.Focus()
                Exit Sub
            End If
            If UsaSedeAmm Then
                ComboSede.Enabled = True
                ComboSede.Focus()
                ComboSedeAmm.Enabled = True
            Else
                ComboSede.Enabled = True
                ComboSedeAmm.Enabled = False
                DataCombo3.Focus()
            End If
        End If
        Carica_Conti()
    End Sub

    ''' <summary>
    ''' Runs when the project combo gains focus and sends focus back to Iddate until the date text
    ''' parses and is accepted. Formatta_data rewrites Val_Data and sets valida. A rejected
    ''' non-empty value is fully selected so it can be retyped.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        If IsDate(Iddate.Text) = False Then
            Iddate.Focus()
            Exit Sub
        End If
        Val_Data = Iddate.Text
        Formatta_data(Val_Data, valida)
        If (Not valida) And Not IsNt(Val_Data) Then
            With Iddate
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
            Iddate.Focus()
            Exit Sub
        End If
        If valida = True Then
            Iddate.Text = Val_Data
            ' Only the False result matters here; the empty Then branch lets a readable date fall
            ' through to the project focus.
            If DataDefinitivaLeggi(CDate(Iddate.Text)) Then

            Else
                MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
                Iddate.Focus()
                Exit Sub
            End If
            DcProgetto.Focus()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) repeats the focus routing of the selection handler using the already
    ''' stored project id. Unlike that handler, it does no date check and does not call
    ''' Carica_Conti.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If (KeyAscii = 13) Or (KeyAscii = 9) Then
            Frame4.Enabled = True
            Frame5.Enabled = True
            If C_ProgettoRendiconto > 10000001.0# Then
                If UsaSedeAmm() Then
                    ComboSede.Enabled = False
                    ComboSedeAmm.Enabled = True
                    ComboSedeAmm.Focus()
                Else
                    ComboSedeAmm.Enabled = False
                    DataCombo3.Focus()
                End If
            Else
                If UsaSedeAmm() Then
                    ComboSede.Enabled = True
                    ComboSede.Focus()
                Else
                    ComboSede.Enabled = True
                    DataCombo3.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' F8 reloads the project list filtered by the typed text, keeping only projects whose chiuso
    ''' is 0 or null. F9 reloads every project with no filter.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The query above never contains "where", so the filter is always joined with " where
            ' ".
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If
            ' The typed text, after Controlla_Likestringa, is wrapped in % wildcards, so it
            ' matches anywhere inside titolobreve.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) &
                      "%' "
            sql = sql & vbCrLf &
                      "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            ' On Error Resume Next stays active for the rest of the method, so a failed lookup of
            ' the current title is ignored.
            On Error Resume Next
            ' After reloading, the title of the stored project is shown again and fully selected,
            ' so new typing replaces it.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If
    End Sub

    ''' <summary>
    ''' On leaving the project combo, the date is checked again and the project's idsede is read
    ''' into C_SedeCompetenza. The site's city is shown, then the currency list is loaded. If no
    ''' project row is found, C_SedeCompetenza keeps its previous value.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        Dim rs As ADODB.Recordset
        If IsNt(C_ProgettoRendiconto) Then Exit Sub
        If Not Funzioni_datadefinitiva.ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        TblInput = "select * from Progetti where id = "
        TblInput = TblInput & C_ProgettoRendiconto
        ' C_sede_1 falls back to Sede_Passaggio only when it is still empty.
        If (IsNt(C_sede_1)) Then
            C_sede_1 = Sede_Passaggio
        End If
        rs = New ADODB.Recordset
        rs.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            C_SedeCompetenza = rs.Fields("idsede").Value
        End If
        ' The same Recordset object is closed and reopened for the second query.
        rs.Close()
        rs.Open("Select * from elencosedi where idsede=" & C_SedeCompetenza, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            ComboSede.Text = rs.Fields("Città").Value
        End If
        rs.Close()
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' The currency list is built from Id_SedeGlobale, not from the project's site. Its text
        ' then shows C_Valuta_2.
        CaricaCB(DataCombo3, StringaCaricaValute(Id_SedeGlobale), "descrizione", "id")
        With DataCombo3
            .Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2)
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Because the conditions use Or, an empty C_Contatto always sends focus to the contact combo.
    ''' With a contact set, focus still goes there if any of the six contact or badge checks on the
    ''' three accounts is true. Only otherwise does Command1 receive focus.
    ''' </summary>
    Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBanca1.SelectionChangeCommitted
        If DCBanca1.SelectedValue Is Nothing Then Exit Sub
        C_contobanca = DCBanca1.SelectedValue
        DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
        Command1.Enabled = True
        If IsNt(C_Contatto) Or F_UsaContatto(F_AvereIntroitiDonor) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) Or F_UsaContatto(F_DareIntroitiDonor) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) Or F_UsaContatto(Id_ContoIntroiti) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) Or F_UsaBadge(F_AvereIntroitiDonor) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) Or F_UsaBadge(F_DareIntroitiDonor) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) Or F_UsaBadge(Id_ContoIntroiti) Then
            DataCombo2.Focus()
        Else
            Command1.Enabled = True
            Command1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same routing as the selection handler, triggered by Enter or Tab. It does nothing until a
    ''' bank account is stored, and here Command1 is enabled only in the final branch.
    ''' </summary>
    Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If (KeyAscii = 13) Or (KeyAscii = 9) Then
            If (IsNt(C_contobanca)) Then
                Exit Sub
            End If
            If IsNt(C_Contatto) Or F_UsaContatto(F_AvereIntroitiDonor) Then
                DataCombo2.Focus()
                Exit Sub
            ElseIf IsNt(C_Contatto) Or F_UsaContatto(F_DareIntroitiDonor) Then
                DataCombo2.Focus()
                Exit Sub
            ElseIf IsNt(C_Contatto) Or F_UsaContatto(Id_ContoIntroiti) Then
                DataCombo2.Focus()
                Exit Sub
            ElseIf IsNt(C_Contatto) Or F_UsaBadge(F_AvereIntroitiDonor) Then
                DataCombo2.Focus()
                Exit Sub
            ElseIf IsNt(C_Contatto) Or F_UsaBadge(F_DareIntroitiDonor) Then
                DataCombo2.Focus()
                Exit Sub
            ElseIf IsNt(C_Contatto) Or F_UsaBadge(Id_ContoIntroiti) Then
                DataCombo2.Focus()
                Exit Sub
            Else
                Command1.Enabled = True
                Command1.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the competence site. The administrative site copies it only while still empty, so an
    ''' earlier administrative choice survives a change of site.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeCompetenza = ComboSede.SelectedValue.ToString
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNt(C_SedeAmm) Then
            C_SedeAmm = C_SedeCompetenza
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        If UsaSedeAmm() Then
            ComboSedeAmm.Enabled = True
            ComboSedeAmm.Focus()
        Else
            ComboSedeAmm.Enabled = False
            DataCombo3.Focus()
        End If

    End Sub

    ''' <summary>
    ''' For a project above the threshold, the site is reloaded from the project each time focus
    ''' enters, and focus is then moved away, so the user cannot edit it. Otherwise an empty site
    ''' defaults to Id_SedeGlobale for both combos.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        If (Not IsNt(C_ProgettoRendiconto)) And C_ProgettoRendiconto > 10000001.0# Then
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            If IsNt(C_SedeAmm) Then
                C_SedeAmm = C_SedeCompetenza
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() Then
                ComboSedeAmm.Enabled = True
                ComboSedeAmm.Focus()
            Else
                ComboSedeAmm.Enabled = False
                DataCombo3.Focus()
            End If
            Exit Sub
        End If
        If IsNt(C_SedeCompetenza) Then
            C_SedeCompetenza = Id_SedeGlobale
            C_SedeAmm = C_SedeCompetenza
        End If
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
    End Sub

    ''' <summary>
    ''' Enter or Tab moves on to the currency combo only once a site is stored.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If (KeyAscii = 13) Or (KeyAscii = 9) Then
            If Not IsNt(C_SedeCompetenza) Then DataCombo3.Focus()
        End If
    End Sub

    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        DataCombo3.Enabled = True
        DataCombo3.Focus()

    End Sub

    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter

        With ComboSedeAmm
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub

    ''' <summary>
    ''' In a single-line If, both colon-separated statements depend on the condition, so the
    ''' currency combo is enabled only when an administrative site exists.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If (KeyAscii = 13) Or (KeyAscii = 9) Then
            If Not IsNt(C_SedeAmm) Then DataCombo3.Enabled = True : DataCombo3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Saves the transfer after checks in this order: date format, bank account, project,
    ''' C_ContoTransfers, contact, description, date period, net amount, currency, and gross amount.
    ''' Each failure returns early, usually focusing the offending field. A missing C_ContoTransfers
    ''' exits silently without moving focus.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsDate(Iddate.Text) = False Then
            Iddate.Focus()
            Exit Sub
        End If
        If IsNt(C_contobanca) Then
            DCBanca1.Focus()
            Exit Sub
        End If
        If IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoTransfers) Then
            Exit Sub
        End If
        ' Unlike the bank handlers, these tests use And, so saving is blocked only when the
        ' contact is empty and at least one account needs a contact or badge.
        If IsNt(C_Contatto) And F_UsaContatto(F_AvereIntroitiDonor) Then
            DataCombo2.Focus()
            Exit Sub
        ElseIf IsNt(C_Contatto) And F_UsaContatto(F_DareIntroitiDonor) Then
            DataCombo2.Focus()
            Exit Sub
        ElseIf IsNt(C_Contatto) And F_UsaContatto(Id_ContoIntroiti) Then
            DataCombo2.Focus()
            Exit Sub
        ElseIf IsNt(C_Contatto) And F_UsaBadge(F_AvereIntroitiDonor) Then
            DataCombo2.Focus()
            Exit Sub
        ElseIf IsNt(C_Contatto) And F_UsaBadge(F_DareIntroitiDonor) Then
            DataCombo2.Focus()
            Exit Sub
        ElseIf IsNt(C_Contatto) And F_UsaBadge(Id_ContoIntroiti) Then
            DataCombo2.Focus()
            Exit Sub
        End If
        If Not IsNt(C_Contatto) Then
            N_Badge = F_Badge(C_Contatto)
        End If
        If IsNt(Description.Text) Then
            Description.Focus()
            Exit Sub
        End If
        If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) _
            Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        If Not IsNumeric(NetTransferred.Text) Then
            MsgBox(S_WrongData)
            NetTransferred.Focus()
            Exit Sub
        End If
        If IsNt(C_Valuta_2) Then
            MsgBox(S_WrongData)
            DataCombo3.Focus()
            Exit Sub
        End If
        If IsNt(NetTransferred.Text) Then
            MsgBox(S_WrongData)
            NetTransferred.Focus()
            Exit Sub
        End If
        ' Grossbirr must be numeric only for currency ids above 1001. For other currencies its
        ' text is not checked here.
        If Not IsNumeric(Grossbirr.Text) And C_Valuta_2 > 1001.0# Then
            MsgBox(S_WrongData)
            Grossbirr.Focus()
            Exit Sub
        End If
        ' TblInput3 is set to TransfersHQ before Aggiorna_Lgg and Salvataggio run.
        TblInput3 = "TransfersHQ"

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' An empty contact is stored as 0 before the save calls.
        If IsNt(C_Contatto) Then
            C_Contatto = 0
        End If
        If Not IsNt(C_Contatto) Then
            N_Badge = F_Badge(C_Contatto)
        End If

        ' Aggiorna_Lgg runs before Salvataggio; both run only after every check above has passed.
        Aggiorna_Lgg()
        Salvataggio()
        ' The transaction numbers, Id_Transferhq and N_Badge are cleared before closing, so these
        ' shared values do not carry over from this save.
        Numerotransazione.Text = 0
        NumerotransazioneIncasso.Text = 0
        Id_Transferhq = 0.0#
        Me.Cursor = System.Windows.Forms.Cursors.Default
        N_Badge = ""
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes the form without any check or save.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' On Error Resume Next makes a failed CDbl conversion skip the assignment and continue. An
    ''' empty contact is then set to 0. When a contact is present, its badge is computed and focus
    ''' moves to Command1.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error Resume Next
        C_Contatto = CDbl(DataCombo2.SelectedValue.ToString)

        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        If IsNt(C_Contatto) Then
            C_Contatto = 0
        End If
        If Not IsNt(C_Contatto) Then
            N_Badge = F_Badge(C_Contatto)
            Command1.Enabled = True
            Command1.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Delete without Shift clears both the stored contact and the visible text.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0 Then
            C_Contatto = 0.0#
            DataCombo2.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' When the chosen bank account does not use contacts, any stored contact is cleared each time
    ''' the combo gains focus.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If Not F_UsaContatto(C_contobanca) Then
            C_Contatto = 0.0#
            DataCombo2.Text = ""
        End If
        With DataCombo2
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Only Enter is handled here, not Tab. The badge is recomputed, and focus moves to Command1
    ''' only when a badge results.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            On Error Resume Next
            If Not IsNt(C_Contatto) Then
                N_Badge = F_Badge(C_Contatto)
            End If
            If Not IsNt(N_Badge) Then
                Command1.Enabled = True
                Command1.Focus()
            End If
        End If
    End Sub

End Class
