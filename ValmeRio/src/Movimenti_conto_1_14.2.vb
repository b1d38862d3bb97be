' Handles a form's controls for entering account movements and for filtering the listing. Each
' combo's SelectedValue is copied into shared fields: filters such as Id_FiltraC, and new-entry
' values such as Id_Conto_Nuovo, C_Badge and C_Valuta. Most filter changes then call Ridimensiona.
' Choosing a project sets the competence and administrative sites and reloads the account list
' through CaricaDcBItem; the chosen account's group then comes from Conto_Collegato. Command2
' checks the contact and badge rules before calling Salvataggio and then clears the new-entry
' fields, while Command7 zeroes the filters and rewrites each combo's text from CaricaValore
' lookups.
Partial Friend Class Movimenti_conto_1_14
	Inherits System.Windows.Forms.Form
	Public WithEvents Descrizione As System.Windows.Forms.TextBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	''' <summary>
	''' Shows the short project title looked up for Id_FiltraP when Command7 resets the filters.
	''' </summary>
	Public WithEvents ComboBox1 As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Button1 As System.Windows.Forms.Button

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' The site is saved and the table reinitialised only when IsNt is false for
        ' C_SedeAmm_Nuova; Ridimensiona runs in either case.
        If Not IsNt(C_SedeAmm_Nuova) Then
            SalvataggioSede()
            DataCombo4.Text = ""
            ' The field is zeroed after SalvataggioSede has used it, so a second click does
            ' nothing until another site is chosen.
            C_SedeAmm_Nuova = 0
            InizializzaTabella()
        End If
        Ridimensiona()
    End Sub

    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        ' Zeroes every filter and new-entry field before the combos are rewritten, so each lookup
        ' below runs with key 0 and the combo shows whatever CaricaValore returns for that key.
        Id_FiltraC = 0
        Id_FiltraI = 0
        Id_FiltraA = 0

        Id_FiltraP = 0
        C_Valuta = 0
        C_Progetto = 0
        Text1.Text = ""
        DataFine.Text = ""
        C_Badge = 0
        S_Badge = 0
        N_Badge = ""
        ' The badge is cleared together with the contact ID.
        Id_Contatto_Nuovo = 0
        C_SedeCompetenza_Nuova = 0
        C_Valuta = 0
        DCValute.Text = ""
        C_SedeAmm_Nuova = 0
        DataReport.Text = ""
        ' Each CaricaValore call takes a table, the column to display, the key column and the key
        ' value. Id_Conto_Nuovo is not zeroed here, so DCBItem keeps showing the current account.
        DataCombo2.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)
        DataCombo4.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm_Nuova)
        DataCombo1.Text = CaricaValoriControlli.CaricaValore("progetti", "Titolobreve", "ID", C_Progetto)
        DataCombo2.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)
        DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Id_Conto_Nuovo)
        DataCombo5.Text = CaricaValoriControlli.CaricaValore("Contatti", "nomesocietà", "idcontatto", Id_Contatto_Nuovo)

        DataCombo7.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", Id_FiltraI)
        DataCombo3.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", Id_FiltraC)
        DataCombo6.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", Id_FiltraA)

        ComboBox1.Text = CaricaValoriControlli.CaricaValore("Progetti", "Titolobreve", "id", Id_FiltraP)
        Ridimensiona()
    End Sub

    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        ' SelectionChangeCommitted can fire with no selected value; leaving here keeps Id_FiltraC
        ' unchanged.
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        ' Any conversion error from assigning SelectedValue to Id_FiltraC is skipped, and the rest
        ' of the handler still runs.
        On Error Resume Next
        Id_FiltraC = DataCombo3.SelectedValue

        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        Ridimensiona()
    End Sub

    Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
        With DataCombo3
            ' Selects the whole text on entry, so typing replaces the current filter value.
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        ' Enter (13) or Tab (9) calls Ridimensiona without waiting for a committed selection.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then Ridimensiona()
    End Sub

    Private Sub DataCombo3_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo3.KeyUp
        ' Delete pressed without Shift clears the competence-site filter.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            Id_FiltraC = 0
            Ridimensiona()
        End If
    End Sub

    Private Sub DataCombo8_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo8.SelectionChangeCommitted
        If DataCombo8.SelectedValue Is Nothing Then Exit Sub
        C_Badge = DataCombo8.SelectedValue
        DataCombo8.Text = DataCombo8.GetItemText(DataCombo8.SelectedItem)
        ' S_Badge is derived from the chosen badge through F_Badge each time the selection
        ' changes.
        S_Badge = Funzioni_leggi_conto_fornitori.F_Badge(C_Badge)
        Ridimensiona()
    End Sub

    Private Sub DataCombo8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo8.Enter
        With DataCombo8
            .Select(0, Len(DataCombo8.Text))
        End With
    End Sub

    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        With DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim data As Boolean
        ' Only Enter is acted on. With an empty date it calls Ridimensiona; otherwise the text
        ' goes through Formatta_data and is written back.
        If KeyAscii = 13 Then
            If IsNt(DataInizio.Text) Then
                Ridimensiona()
            Else
                Val_Data = DataInizio.Text
                Formatta_data(Val_Data, data)
                DataInizio.Text = Val_Data
                ' Focus moves on to DataFine only when Formatta_data leaves data True, so the user
                ' stays on the field otherwise.
                If data = True Then DataFine.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then Exit Sub


        Id_Conto_Nuovo = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        ' The group is derived from the account at once, so later steps that read Id_Gruppo_Nuovo
        ' see a group consistent with the chosen account.
        Id_Gruppo_Nuovo = Conto_Collegato(Id_Conto_Nuovo)

        DataCombo5.Focus()
    End Sub

    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        ' A report date change needs a competence project, a parsable DataReport date, and a date
        ' not earlier than the one LaDataDefProgetto returns for that project.
        If IsNt(C_ProgettoCompetenza) Then Exit Sub
        If Not IsDate(DataReport.Text) Then
            MsgBox(S_WrongDate)
            Exit Sub
        End If
        If CDate(DataReport.Text) < LaDataDefProgetto(C_ProgettoCompetenza) Then
            MsgBox(S_WrongDate)
            DataReport.Focus()
            Exit Sub
        End If


        ' The AppStarting cursor is shown only while CambiaDataReport runs.
        Cursor = Cursors.AppStarting
        CambiaDataReport()
        Cursor = Cursors.Default
    End Sub

    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Me.Close()
    End Sub

    'fa il salvataggio del movimento e inizializza alcune variabili.
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click


        ' When an account is chosen, IdContoLeggi decides whether a contact is required. If it
        ' returns False, any chosen contact is dropped; if it returns True and no contact is set,
        ' Errore is raised and focus goes to DataCombo5 without saving.
        If Not IsNt(Id_Conto_Nuovo) Then
            Variabile_passaggio = Id_Conto_Nuovo
            Variabile_passaggio1 = Conto_Collegato(Id_Conto_Nuovo)
            If Funzioni_leggi_conto_fornitori.IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                Id_Contatto_Nuovo = 0
            Else
                If IsNt(Id_Contatto_Nuovo) Then
                    Errore = True
                    DataCombo5.Enabled = True
                    DataCombo5.Focus()
                    Exit Sub
                End If
            End If
        End If
        ' A badge is demanded only when the new account uses badges and Id_conto does not. For
        ' example, new account with badges and Id_conto without them, plus an empty N_Badge, stops
        ' here.
        If ValutaIdeale.F_UsaBadge(Id_Conto_Nuovo) = True And ValutaIdeale.F_UsaBadge(Id_conto) = False Then
            If IsNt(N_Badge) Then
                Errore = True
                DataCombo5.Enabled = True
                DataCombo5.Focus()
                Exit Sub
            End If
        End If


        ' For accounts that do not use badges, any leftover badge number is discarded so it is not
        ' saved with the movement.
        If ValutaIdeale.F_UsaBadge(Id_Conto_Nuovo) = False Then
            N_Badge = ""
        End If
        Cursor = Cursors.AppStarting
        ' The group is recomputed just before saving. Salvataggio runs only when both the account
        ' and its group are set; otherwise the fields are still cleared below.
        Id_Gruppo_Nuovo = Conto_Collegato(Id_Conto_Nuovo)
        If Not IsNt(Id_Conto_Nuovo) And Not IsNt(Id_Gruppo_Nuovo) Then
            Salvataggio()
        End If
        ' After each attempt the contact, sites, account, group, badge and currency for the next
        ' entry are cleared, while the filters stay as they are.
        Id_Contatto_Nuovo = 0
        C_SedeCompetenza_Nuova = 0

        C_SedeAmm_Nuova = 0
        DataCombo2.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)
        DataCombo4.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm_Nuova)
        Id_Conto_Nuovo = 0
        Id_Gruppo_Nuovo = 0
        N_Badge = 0
        Id_Valuta = 0
        ' From here on, errors raised in Ridimensiona or CaricaDcBItem are skipped, so the cursor
        ' is still restored and focus returns to DataCombo1.
        On Error Resume Next

        Ridimensiona()
        CaricaDcBItem()
        Cursor = Cursors.Default
        DataCombo1.Focus()

    End Sub


    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        EsportaInExcel()

    End Sub


    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        C_Progetto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        ' A project value that IsNt flags stops the handler before any site is changed.
        If IsNt(C_Progetto) Then Exit Sub
        ' For project IDs above 10000001, the competence site comes from Sede_progetto and the
        ' administrative site is cleared. Focus then goes to DataCombo4, and the account list is
        ' reloaded at the end.
        If C_Progetto > 10000001 Then
            C_SedeCompetenza_Nuova = Sede_progetto(C_Progetto)
            C_SedeAmm_Nuova = 0

            DataCombo2.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)
            DataCombo4.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm_Nuova)

            DataCombo2.Enabled = True
            DataCombo2.Enabled = False

            DataCombo4.Focus()
        Else
            ' For other projects both sites are cleared and the account list is reloaded right
            ' away, with focus on the competence-site combo for manual choice.
            C_SedeCompetenza_Nuova = 0

            C_SedeAmm_Nuova = 0

            DataCombo2.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)
            DataCombo4.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm_Nuova)
            DataCombo2.Enabled = True
            DataCombo2.Enabled = True
            CaricaDcBItem()
            DataCombo2.Focus()
            Exit Sub
        End If
        CaricaDcBItem()
        DCBItem.Focus()
    End Sub
    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress

        ' Enter repeats the project logic for a typed project. Unlike SelectionChangeCommitted, a
        ' high project ID also sets Id_FiltraC to the project's site.
        If Asc(eventArgs.KeyChar) = 13 Then
            If C_Progetto > 10000001 Then
                C_SedeCompetenza_Nuova = Sede_progetto(C_Progetto)
                Id_FiltraC = C_SedeCompetenza_Nuova
                C_SedeCompetenza_Nuova = Sede_progetto(C_Progetto)
                C_SedeAmm_Nuova = 0
                DataCombo2.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)
                DataCombo4.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm_Nuova)
                DataCombo2.Enabled = True
                DataCombo2.Enabled = False
            Else
                ' Here the sites are taken from the current filters Id_FiltraC and Id_FiltraA
                ' instead of being cleared.
                C_SedeCompetenza_Nuova = Id_FiltraC
                C_SedeAmm_Nuova = Id_FiltraA
                DataCombo2.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)
                DataCombo4.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm_Nuova)
                DataCombo2.Enabled = True
                DataCombo2.Enabled = True
                ' Resets the competence combo's background through ColorTranslator.FromOle.
                DataCombo2.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                CaricaDcBItem()
                DataCombo2.Focus()
                Exit Sub
            End If
            CaricaDcBItem()
            DCBItem.Focus()
        End If
    End Sub
    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        With DCBItem
            .Select(0, Len(DCBItem.Text))
        End With
    End Sub

    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)

        Ridimensiona()
    End Sub

    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        With DCValute
            .Select(0, Len(DCValute.Text))
        End With
    End Sub

    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Then Ridimensiona()
    End Sub

    Private Sub DCValute_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCValute.KeyUp
        ' Delete without Shift clears the currency filter.
        If eventArgs.Shift = 0 And eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Valuta = 0
            Ridimensiona()
        End If
    End Sub

    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        ' Each option clears the other two, giving one choice among the three. Their own
        ' CheckedChanged handlers then see Checked False and do nothing, so the account list is
        ' reloaded once per change.
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBItem()
        End If
    End Sub

    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            CaricaDcBItem()
        End If
    End Sub

    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            CaricaDcBItem()
        End If
    End Sub

End Class
