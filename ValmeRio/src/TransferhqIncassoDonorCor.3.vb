' Event handlers for a data-entry form that records a transfer against a project. The user picks a
' project, a competence seat, an administrative seat, a currency, amounts, a description, a bank
' account and sometimes a contact. Each combo's selection writes its id into a shared variable:
' C_ProgettoRendiconto, C_SedeCompetenza, C_SedeAmm, C_Valuta_2, C_contobanca and C_Contatto.
' Later handlers read those ids to choose where focus goes next, so the usual path is date, then
' project, seats, currency, amounts, description, bank, contact and finally Command1. Command1
' re-checks every value in order, then calls Aggiorna_Lgg and Salvataggio, clears the transaction
' state and closes the form.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Friend Class TransferhqIncassoDonorCor
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Stores the chosen project id and opens Frame4 and Frame5. Carica_Conti is reached only when
    ''' the date check does not fail, so a rejected date leaves the account list unloaded.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Return
        C_ProgettoRendiconto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        Frame4.Enabled = True
        Frame5.Enabled = True
        ' A project id above 10000001 (for example 10000002, but not 10000001) skips ComboSede.
        ' The seat is then resolved elsewhere, and the date is checked with ControllaDate using
        ' Iddate as both bounds.
        If C_ProgettoRendiconto > 10000001 Then
            If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Iddate.Focus()
                Exit Sub
            End If
            If UsaSedeAmm() Then ComboSedeAmm.Focus() Else DataCombo3.Focus()
        Else
            ' ComboSede is opened for editing only when IsNt reports no competence seat yet.
            ' Otherwise the seat stays locked and focus jumps ahead.
            If IsNt(C_SedeCompetenza) Then
                ComboSede.Enabled = True
                ComboSede.Focus()
            Else
                ComboSede.Enabled = False
                If UsaSedeAmm() Then ComboSedeAmm.Focus() Else DataCombo3.Focus()
            End If
        End If
        Carica_Conti()
    End Sub

    ''' <summary>
    ''' Gates entry to the project combo on a usable date. Formatta_data rewrites Val_Data and sets
    ''' valida. Invalid non-empty text is selected for retyping. Valid text is written back and must
    ''' also pass DataDefinitivaLeggi. If valida is false and Val_Data is empty, neither branch
    ''' runs.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        If Not IsDate(Iddate.Text) Then Iddate.Focus() : Exit Sub
        Val_Data = Iddate.Text
        Formatta_data(Val_Data, valida)
        If valida = False And Not IsNt(Val_Data) Then
            With Iddate
                .Select(0, Len(.Text))
            End With
            Iddate.Focus()
        ElseIf valida = True Then
            Iddate.Text = Val_Data
            If Not DataDefinitivaLeggi(CDate(Iddate.Text)) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
                Iddate.Focus()
                Exit Sub
            End If
            DcProgetto.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) repeats the focus routing of SelectionChangeCommitted. It does no date
    ''' check, ignores UsaSedeAmm and does not call Carica_Conti.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If (Asc(e.KeyChar) = 13) Or (Asc(e.KeyChar) = 9) Then
            Frame4.Enabled = True
            Frame5.Enabled = True
            If C_ProgettoRendiconto > 10000001 Then
                DataCombo3.Focus()
            Else
                If IsNt(C_SedeCompetenza) Then
                    ComboSede.Enabled = True
                    ComboSede.Focus()
                Else
                    DataCombo3.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        Dim F As String
        Dim I As String
        Dim M As String
        ' Delete without Shift only clears the held project id. The combo text stays, so a later
        ' Leave exits early through IsNt.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_ProgettoRendiconto = 0
        End If

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            ' The text filter is joined with " where " or " and ", depending on whether the query
            ' already contains "where". The query built just above has none, so the jump to wdl1
            ' supplies " where ".
            If VB.InStr(1, sql, "where") Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo wdl1
            End If
            sql = sql & vbCrLf & " and "
wdl1:
            ' The typed text goes through Controlla_Likestringa and is wrapped in % on both sides.
            ' Typing "wat" therefore lists every open project whose short title contains "wat".
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "


            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            ' From here to the end of the sub, any error is skipped. A failing CaricaValore leaves
            ' the text as it was.
            On Error Resume Next
            F = "progetti" : I = "titolobreve" : M = "id"
            ' After the list reload, the title of the still-held project id is put back and fully
            ' selected.
            DcProgetto.Text = CaricaValore(F, I, M, C_ProgettoRendiconto)

            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If
        ' F9 reloads every project, including closed ones, ordered by short title and with no text
        ' filter.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then

            sql = "Select id,titolobreve from progetti"

            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            F = "progetti" : I = "titolobreve" : M = "id"
            DcProgetto.Text = CaricaValore(F, I, M, C_ProgettoRendiconto)

            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If

    End Sub

    ''' <summary>
    ''' Resolves the seat that owns the selected project, shows that seat's city, and reloads the
    ''' currency list for that seat. If the project row is missing, C_SedeCompetenza keeps its
    ''' previous value.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        If IsNt(C_ProgettoRendiconto) Then Exit Sub

        TblInput = "select * from Progetti where id = "
        TblInput = TblInput & C_ProgettoRendiconto
        If IsNt(C_sede_1) Then C_sede_1 = Id_SedeGlobale
        Dim RsCom As New ADODB.Recordset
        ' The id is concatenated into the SQL as a bare number. The recordset is reused for the
        ' seat lookup after Close.
        RsCom.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not RsCom.EOF Then
            C_SedeCompetenza = RsCom.Fields("idsede").Value
        End If
        RsCom.Close()
        RsCom.Open("Select * from elencosedi where idsede=" & C_SedeCompetenza, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not RsCom.EOF Then
            ComboSede.Text = RsCom.Fields("Città").Value
        End If
        RsCom.Close()
        ' The busy cursor covers the currency reload. The reset below runs after On Error Resume
        ' Next, so an error in that reset line is skipped.
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        CaricaCB(DataCombo3, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
        With DataCombo3
            'UPGRADE_WARNING: L'impostazione di DataCombo3.Text viene modificata perché probabilmente generata da una proprietà predefinita. Fare clic per ulteriori informazioni:'
            .Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2)
            .Select(0, Len(.Text))
        End With

        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Stores the bank account. Each of the six branches does the same thing: when no contact is
    ''' set and any of the three accounts needs a contact or badge, focus goes to DataCombo2. Only
    ''' when none applies is Command1 enabled.
    ''' </summary>
    Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBanca1.SelectionChangeCommitted
        If DCBanca1.SelectedValue Is Nothing Then Return
        C_contobanca = DCBanca1.SelectedValue
        DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
        If IsNt(C_Contatto) And F_UsaContatto(F_AvereIntroitiDonor) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) And F_UsaContatto(F_DareIntroitiDonor) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) And F_UsaContatto(Id_ContoIntroiti) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) And F_UsaBadge(F_AvereIntroitiDonor) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) And F_UsaBadge(F_DareIntroitiDonor) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) And F_UsaBadge(Id_ContoIntroiti) Then
            DataCombo2.Focus()
        Else
            Command1.Enabled = True
            Command1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same routing as the bank selection handler, but triggered by Enter or Tab.
    ''' </summary>
    Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress
        If (Asc(e.KeyChar) = 13) Or (Asc(e.KeyChar) = 9) Then
            If IsNt(C_Contatto) And F_UsaContatto(F_AvereIntroitiDonor) Then
                DataCombo2.Focus()
            ElseIf IsNt(C_Contatto) And F_UsaContatto(F_DareIntroitiDonor) Then
                DataCombo2.Focus()
            ElseIf IsNt(C_Contatto) And F_UsaContatto(Id_ContoIntroiti) Then
                DataCombo2.Focus()
            ElseIf IsNt(C_Contatto) And F_UsaBadge(F_AvereIntroitiDonor) Then
                DataCombo2.Focus()
            ElseIf IsNt(C_Contatto) And F_UsaBadge(F_DareIntroitiDonor) Then
                DataCombo2.Focus()
            ElseIf IsNt(C_Contatto) And F_UsaBadge(Id_ContoIntroiti) Then
                DataCombo2.Focus()
            Else
                Command1.Enabled = True
                Command1.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' On leaving, an account that uses badges enables DataCombo2 and pulls focus there. This can
    ''' override a focus move to Command1 made just before.
    ''' </summary>
    Private Sub DCBanca1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBanca1.Leave
        If Not IsNt(C_contobanca) Then
            If F_UsaBadge(C_contobanca) Then
                DataCombo2.Enabled = True
                DataCombo2.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the competence seat. The administrative seat defaults to the competence seat only
    ''' while it is unset, so an earlier choice survives.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        C_SedeCompetenza = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenza) Then C_SedeAmm = C_SedeCompetenza

        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        If UsaSedeAmm() Then ComboSedeAmm.Focus() Else DataCombo3.Focus()

    End Sub

    ''' <summary>
    ''' For projects above 10000001, the seat comes from Sede_progetto and focus leaves at once, so
    ''' the user cannot edit ComboSede.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)

            If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenza) Then C_SedeAmm = C_SedeCompetenza

            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() Then ComboSedeAmm.Focus() Else DataCombo3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab rewrites both combos' text from the held ids, which discards any typed but
    ''' uncommitted text. Focus moves on only once a competence seat is set.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress

        If (Asc(e.KeyChar) = 13) Or (Asc(e.KeyChar) = 9) Then
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenza) Then C_SedeAmm = C_SedeCompetenza

            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

            If Not IsNt(C_SedeCompetenza) Then
                If UsaSedeAmm() Then ComboSedeAmm.Focus() Else DataCombo3.Focus()
            End If


        End If

    End Sub

    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)

        If Not IsNt(C_SedeAmm) Then DataCombo3.Focus()
    End Sub

    ''' <summary>
    ''' The administrative seat cannot be edited before a project is chosen. On entry it shows the
    ''' held or defaulted seat fully selected.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter

        If IsNt(C_ProgettoRendiconto) Then DcProgetto.Focus() : Exit Sub

        If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenza) Then C_SedeAmm = C_SedeCompetenza

        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub

    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress

        If (Asc(e.KeyChar) = 13) Or (Asc(e.KeyChar) = 9) Then
            If Not IsNt(C_SedeAmm) Then DataCombo3.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and each failure focuses the offending control and exits: date,
    ''' project, transfer account, contact, bank, description, date range, net amount, currency,
    ''' gross amount. The contact test repeats the chain used by the bank handlers.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If Not IsDate(Iddate.Text) Then Iddate.Focus() : Exit Sub
        If IsNt(C_ProgettoRendiconto) Then DcProgetto.Focus() : Exit Sub


        If IsNt(F_ContoTransfers) Then Exit Sub
        If IsNt(C_Contatto) And F_UsaContatto(F_AvereIntroitiDonor) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) And F_UsaContatto(F_DareIntroitiDonor) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) And F_UsaContatto(Id_ContoIntroiti) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) And F_UsaBadge(F_AvereIntroitiDonor) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) And F_UsaBadge(F_DareIntroitiDonor) Then
            DataCombo2.Focus()
        ElseIf IsNt(C_Contatto) And F_UsaBadge(Id_ContoIntroiti) Then
            DataCombo2.Focus()
        Else
            ' An unset contact becomes 0 before F_Badge, so the badge lookup always gets a number.
            If IsNt(C_Contatto) Then C_Contatto = 0
            N_Badge = F_Badge(C_Contatto)
            If IsNt(C_contobanca) Then DCBanca1.Focus() : Exit Sub
            If IsNt(Description.Text) Then Description.Focus() : Exit Sub
            ' Id_Progetto is set before ControllaDate and the save calls run, so both see the
            ' chosen project.
            Id_Progetto = C_ProgettoRendiconto
            If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Iddate.Focus()
                Exit Sub
            End If

            If IsNt(NetTransferred.Text) Then
                MsgBox(S_NonCompleto)
                NetTransferred.Focus() : Exit Sub
            End If
            If Not IsNumeric(NetTransferred.Text) Then
                MsgBox(S_NonCompleto)
                NetTransferred.Focus() : Exit Sub
            End If

            If IsNt(C_Valuta_2) Then
                MsgBox(S_NonCompleto)
                DataCombo3.Focus() : Exit Sub
            End If

            ' A gross amount is required only for currency ids above 1001. Id 1001 needs only the
            ' net amount, matching the DataCombo3 routing straight to NetTransferred.
            If Not IsNumeric(Grossbirr.Text) And C_Valuta_2 > 1001 Then
                MsgBox(S_NonCompleto)
                Grossbirr.Focus() : Exit Sub
            End If


            TblInput3 = "TransfersHQ"
            ' An error in Aggiorna_Lgg, Salvataggio or the resets after them jumps to errore.
            ' Aggiorna_Lgg always runs before Salvataggio.
            On Error GoTo errore
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Call Aggiorna_Lgg()
            Call Salvataggio()
            ' After a successful save, the transaction number, Id_Transferhq, N_transizione and
            ' Sede_Passaggio are zeroed before the form closes.
            Numerotransazione.Text = 0
            Id_Transferhq = 0
            Me.Cursor = System.Windows.Forms.Cursors.Default

            N_transizione = 0
            Sede_Passaggio = 0
            Me.Close()
            Exit Sub
errore:
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MsgBox(Err.Description)
            ' After the message, the sub exits without the reset steps, and the form stays open
            ' with the entered data.
            Exit Sub

        End If
    End Sub


    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the contact. Errors are skipped from here on. F_Badge runs only for a set contact,
    ''' but Command1 is enabled and focused either way.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub

        On Error Resume Next
        C_Contatto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        If Not IsNt(C_Contatto) Then
            N_Badge = F_Badge(C_Contatto)
            Command1.Enabled = True
            Command1.Focus()
        End If


        Command1.Enabled = True
        Command1.Focus()

    End Sub

    ''' <summary>
    ''' Delete without Shift clears both the contact id and its text, so Command1 treats the contact
    ''' as missing again.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        If (e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0) Then
            C_Contatto = 0
            DataCombo2.Text = ""

        End If
    End Sub

    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        ' If the bank account does not use contacts, any earlier contact is dropped on entry.
        If Not F_UsaContatto(C_contobanca) Then C_Contatto = 0 : DataCombo2.Text = ""
        With DataCombo2
            .Select(0, Len(DataCombo2.Text))
        End With

    End Sub

    ''' <summary>
    ''' Only Enter counts here, not Tab. Command1 is enabled only once a contact is held.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Then
            On Error Resume Next
            If Not IsNt(C_Contatto) Then
                N_Badge = F_Badge(C_Contatto)
                Command1.Enabled = True
                Command1.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' On entry, shows the description of the held currency id, fully selected, so stale typed text
    ''' is replaced.
    ''' </summary>
    Private Sub DataCombo3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo3.Enter
        With DataCombo3
            'UPGRADE_WARNING: L'impostazione di DataCombo3.Text viene modificata perché probabilmente generata da una proprietà predefinita. Fare clic per ulteriori informazioni:'
            .Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2)
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        C_Valuta_2 = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        ' Currency 1001 goes straight to the net amount. Any other id goes to Grossbirr first,
        ' since Command1 requires a gross amount for those.
        If C_Valuta_2 = 1001 Then

            NetTransferred.Focus()
            Exit Sub

        End If

        Grossbirr.Focus()

    End Sub

    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        If (Asc(e.KeyChar) = 13) Or (Asc(e.KeyChar) = 9) Then
            ' With no currency held, Enter or Tab leaves focus in the combo.
            If IsNt(C_Valuta_2) Then Exit Sub
            If C_Valuta_2 = 1001 Then
                NetTransferred.Focus()
                Exit Sub
            End If
            Grossbirr.Focus()
        End If
    End Sub

    Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave

    End Sub

    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
        With Description
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab moves to the bank combo only when the description is not empty.
        If (KeyAscii = 13) Or (KeyAscii = 9) Then
            If Not IsNt(Description.Text) Then DCBanca1.Focus()
        End If
        ' KeyAscii is written back unchanged, and a zero character is marked as handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
