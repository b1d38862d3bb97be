' Records a transfer of an amount between a debit side and a credit side, each described by a
' project, a competence site, an administrative site, an account and, where required, a contact.
' Command1_Click checks the form-level C_ values and text boxes in a fixed order. On the first gap
' it focuses the matching control and stops. Once every check passes, it posts the debit and then
' the credit through the AggLgg_ and Salva_Riga routines and closes the form. Azzera zeroes those
' same values and reloads the combo captions from them, and the key handlers move focus or reload
' the project lists.
Imports VB = Microsoft.VisualBasic
Partial Friend Class I_GiroContoCorr
    Inherits System.Windows.Forms.Form

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' With this setting any runtime error jumps to Err_label, which reports it and
        ' closes the form.
        On Error GoTo Err_label

        ' Each check below returns at the first failure, so the user fixes one field at a time;
        ' the order of the checks sets which control gets focus.
        If Not IsDate(Iddate.Text) Then

            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        If IsNt(C_progetto_Debito) Then

            DcProgetto.Focus()
            Exit Sub
        End If


        ' Only project ids above 10000001 have their competence site taken from the project
        ' through Sede_progetto. Otherwise the site already held in the field is kept and must be
        ' set by the user.
        If C_progetto_Debito > 10000001 Then

            C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
        End If
        If C_progetto_Credito > 10000001 Then

            C_SedeCompetenzaCredito = Sede_progetto(C_progetto_Credito)
        End If
        If IsNt(C_SedeCompetenzaDebito) Then

            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(C_SedeAmmDebito) Then

            ComboSedeAmm.Focus()
            Exit Sub
        End If


        If IsNt(C_SedeCompetenzaCredito) Then

            ComboSede1.Focus()
            Exit Sub
        End If
        If IsNt(C_SedeAmmCredito) Then

            ComboSedeAmm1.Focus()
            Exit Sub
        End If
        If IsNt(C_progetto_Credito) Then

            DcProgetto1.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoAppoggio) Then
            Iddate.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoDebito) Then
            DCDebito.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoCredito) Then
            DCDebito.Focus()
            Exit Sub
        End If
        If IsNt(Descrizione.Text) Then

            Descrizione.Focus()
            Exit Sub
        End If
        Id_Progetto = C_progetto_Debito
        ' ControllaDate gets the same date as both bounds, once for the debit project and once for
        ' the credit project.
        If Not Funzioni_datadefinitiva.ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Debito, Sede_Passaggio) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        If Not Funzioni_datadefinitiva.ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Credito, Sede_Passaggio) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Iddate.Focus()
            ' From this check onward a failure jumps to L2, which closes the form instead of
            ' leaving it open for correction.
            GoTo L2
        End If
        ' The amount must be numeric and non-empty; either failure shows the incomplete-data
        ' message.
        If Not IsNumeric(V_Euro.Text) Or IsNt(V_Euro.Text) Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.OkOnly)
            V_Euro.Focus()
            GoTo L2
        End If


        If IsNt(C_Valuta) Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.OkOnly)
            DC_Valuta.Focus()
            GoTo L2
        End If
        ' A currency id above 1001 also requires a foreign-currency amount in V_Valuta.
        If C_Valuta > 1001 And IsNt(V_Valuta.Text) Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.OkOnly)
            V_Valuta.Focus()
            GoTo L2
        End If

        ' For an account that does not use a badge, the account and its linked account are passed
        ' through the shared Variabile_passaggio fields. When IdContoLeggi returns True, a contact
        ' is required, and the contact combo is cleared and focused if none is set.
        If Not F_UsaBadge(C_ContoDebito) Then
            Variabile_passaggio = C_ContoDebito
            Variabile_passaggio1 = Conto_Collegato(C_ContoDebito)
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                If IsNt(C_ContattoDebito) Then
                    DataCombo2.Text = ""
                    DataCombo2.Focus()
                    Exit Sub
                End If
            End If
        End If


        If Not F_UsaBadge(C_ContoCredito) Then
            Variabile_passaggio = C_ContoCredito
            Variabile_passaggio1 = Conto_Collegato(C_ContoCredito)
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                If IsNt(C_ContattoCredito) Then

                    DataCombo4.Text = ""
                    DataCombo4.Focus()
                    Exit Sub
                End If
            End If
        End If


        If DataDefinitivaLeggi(CDate(Iddate.Text)) Then
        Else

            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub

        End If
        If DataDefinitivaLeggi(CDate(Iddate.Text)) Then

        Else

            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub

        End If
        ' Posting runs in this order: debit ledger update, debit row, credit ledger update, credit
        ' row, then Close_rrcd. An error in any step goes to Err_label, and nothing in this method
        ' reverses the steps already completed.
        AggLgg_Debito()

        Salva_RigaDebito()

        AggLgg_Credito()


        Salva_RigaCredito()


        Close_rrcd()

L2:
        Close()

        Exit Sub
Err_label:


        MsgBox(Err.Description)

        ' Resume clears the error and continues at L2, so the form closes after the message.
        Resume L2
    End Sub


    ''' <summary>
    ''' All ids are zeroed before the CaricaValore calls, so every combo caption is looked up with
    ''' id 0; for example, DcProgetto gets the titolobreve for project id 0.
    ''' </summary>
    Private Sub Azzera()
        C_ContattoDebito = 0
        C_ContattoCredito = 0
        DataCombo4.Text = ""
        DataCombo2.Text = ""
        Iddate.Text = ""


        ' Amounts are reset with a comma decimal separator.
        V_Valuta.Text = "0,00"
        V_Euro.Text = "0,00"

        C_Valuta = 0
        Numerotransazione_C.Text = ""
        Numerotransazione_S.Text = ""
        Descrizione.Text = "G/Conto "
        C_progetto_Debito = 0
        C_progetto_Credito = 0
        C_SedeAmmDebito = 0
        C_SedeAmmCredito = 0
        C_SedeCompetenzaDebito = 0

        C_SedeCompetenzaCredito = 0
        N_BadgeCredito = ""

        N_BadgeDebito = ""

        DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
        DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)

        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
        DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Credito)

        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)

        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaCredito)
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)

    End Sub
    ''' <summary>
    ''' Closes without validating or posting anything.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Close()
    End Sub

    ''' <summary>
    ''' The committed selection is stored in C_Valuta, which Command1_Click and the Enter key
    ''' handler test.
    ''' </summary>
    Private Sub DC_Valuta_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DC_Valuta.SelectionChangeCommitted

        If Not (DC_Valuta.SelectedValue Is Nothing) Then

            C_Valuta = DC_Valuta.SelectedValue
            DC_Valuta.Text = DC_Valuta.GetItemText(DC_Valuta.SelectedItem)
            V_Valuta.Focus()
        End If
    End Sub


    Private Sub DC_Valuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DC_Valuta.Enter
        With DC_Valuta
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub


    ''' <summary>
    ''' Tab keeps focus on the currency combo. Enter moves on to V_Valuta only after a currency has
    ''' been chosen.
    ''' </summary>
    Private Sub DC_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DC_Valuta.KeyPress


        If Asc(e.KeyChar) = 9 Then


            DC_Valuta.Focus()


            Exit Sub
        End If

        If Asc(e.KeyChar) = 13 Then
            If IsNt(C_Valuta) = False Then


                V_Valuta.Focus()

                Exit Sub
            End If
        End If
    End Sub


    Private Sub DcProgetto1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto1.KeyUp
        ' F8 without Shift reloads both project combos, keeping only open projects (chiuso 0 or
        ' null) whose titolobreve contains the typed text.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then


            sql = "Select id,titolobreve from progetti"

            ' The query was just assigned without "where", so the Else branch always runs: it
            ' appends " where " and skips the " and " line. Typing "abc" gives "... where
            ' titolobreve like '%abc%' and (chiuso=0 or chiuso is null) order by titolobreve",
            ' with the typed text passed through Controlla_Likestringa first.
            If InStr(1, sql, "where", vbBinaryCompare) <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo L0
            End If
            sql = sql & vbCrLf & " and "
L0:

            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto1.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            Call CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            ' From here, errors in the rest of the handler are ignored.
            On Error Resume Next

            On Error Resume Next

            ' Reloading the list changes the combo text, so the caption is restored from
            ' C_progetto_Credito and fully selected for overtyping.
            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Credito)
            With DcProgetto1
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If


        ' F9 reloads every project, closed ones included, with no text filter.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then

            sql = "Select id,titolobreve from progetti"

            sql = sql & vbCrLf & "    order by titolobreve"
            Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            Call CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            On Error Resume Next

            On Error Resume Next

            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Credito)
            With DcProgetto1
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets typing replace the default "G/Conto " prefix.
    ''' </summary>
    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        With Descrizione
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Tab or Enter moves on to the currency combo only when the description is not empty;
        ' otherwise focus stays here.
        If KeyAscii = 9 Or KeyAscii = 13 Then
            If Not IsNt(Descrizione.Text) Then
                DC_Valuta.Focus()
                Exit Sub
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        ' A character code of 0 is marked as handled so it is not inserted.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
