' Handles keyboard-driven entry on this form: a date (Data), a report date (Data_report), an
' account (DCBItem), a contact (DcContatti), a description, invoice fields, a currency (DcValute)
' and deposit amounts. Each KeyPress handler acts only on Enter (13) or Tab (9): it marks the key
' handled, validates or reformats the field, and moves focus to the next field in a fixed order.
' The Enter handlers re-check earlier fields or pre-fill defaults, so a field reached out of order
' still gets validated. Module-level values PD_ProgR, PD_Conto, PD_Contatto and PD_Val carry
' selections from one handler to the next. The flow ends in Eurodepositi_KeyPress, which calls
' Salvataggio and then either Command1_Click or Prepara_inserimento.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Formatta_data rewrites the string it is given and reports success through its second
    ''' argument. On failure the text is selected for retyping and focus stays on Data. When
    ''' PD_ProgR is set, DataDefinitivaLeggi must also accept the date, or focus returns to Data.
    ''' Only after both checks does focus move to Data_report.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim RitornoFormatta_data As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Marking the key handled keeps Enter or Tab from reaching the textbox, so this
            ' handler alone decides where focus goes.
            eventArgs.Handled = True
            Dim DataFormattata As String = Data.Text
            Call Formatta_data(DataFormattata, RitornoFormatta_data)

            If RitornoFormatta_data = False Then
                With Data
                    .Select(0, Len(.Text))
                End With
                Exit Sub
            End If
            Data.Text = DataFormattata

            If IsNothing.IsNt(PD_ProgR) = False Then
                If Not DataDefinitivaLeggi(CDate(Data.Text)) Then
                    MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                    Data.Focus()
                    Exit Sub
                End If
            End If
            Data_report.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every entry to Data_report, so it catches arriving there with a bad Data. A
    ''' non-date, or a date that ControllaDate refuses for PD_ProgR and the global site, sends focus
    ''' back to Data. Under On Error Resume Next, a failing CDate or lookup skips only that
    ''' statement and execution continues.
    ''' </summary>
    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        On Error Resume Next
        If IsDate(Data.Text) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Data.Focus()
        Else
            If Not ControllaDate(CDate(Data.Text), CDate(Data.Text), PD_ProgR, Identificasede.Id_SedeGlobale) Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                Data.Focus()
            Else
                ' Data_report starts as a copy of Data unless a different valid date was entered.
                If IsDate(Data_report.Text) = False Or CDate(Data_report.Text) = CDate(Today) Then
                    ' For example, if Data_report still shows today's date and Data holds an
                    ' earlier date, Data_report takes Data's value. A different valid date typed
                    ' here earlier is kept.
                    Data_report.Text = Data.Text
                End If

                With Data_report
                    .Select(0, Len(.Text))
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' ControllaDate checks Data and Data_report together, and on failure focus goes back to Data
    ''' rather than to Data_report. Passing that check opens the grid frame and moves focus on to
    ''' the account combo.
    ''' </summary>
    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim RitornoFormatta_data As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Dim DataFormattata As String = Data_report.Text
            Call Formatta_data(DataFormattata, RitornoFormatta_data)

            If RitornoFormatta_data = False Then
                Data_report.Focus()
                Exit Sub
            End If

            Data_report.Text = DataFormattata

            If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), PD_ProgR, Identificasede.Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                Data.Focus()
                Exit Sub
            End If

            ' DataValiditaProgetto only produces a warning here; entry continues even when it
            ' returns False.
            If DataValiditaProgetto(CDate(Data_report.Text), PD_ProgR) = False Then
                MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
            End If

            Frame2.Enabled = True
            DataGrid2.Visible = True
            ' An empty invoice date defaults to the report date just formatted.
            If IsNothing.IsNt(DataFattura.Text) Then
                DataFattura.Text = DataFormattata
            End If

            DCBItem.Focus()
        End If
    End Sub

    ''' <summary>
    ''' While PD_Conto is empty, focus skips past Description to the account combo, so no
    ''' description can be typed before an account exists.
    ''' </summary>
    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
        If IsNothing.IsNt(PD_Conto) Then
            DCBItem.Focus()
        Else
            With Description
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    ''' <summary>
    ''' An empty description blocks advancing. Ref_Nr is enabled here, but focus goes to
    ''' NumeroFattura.
    ''' </summary>
    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNothing.IsNt(Description.Text) Then Exit Sub
            Ref_Nr.Enabled = True
            NumeroFattura.Focus()
        End If
    End Sub

    ''' <summary>
    ''' KeyData \ &amp;H10000 keeps only the modifier bits (Shift, Control and Alt sit at
    ''' &amp;H10000 and above), so Shift = 0 means no modifier was held. F8 reloads the combo
    ''' filtered by its current text, F9 reloads every contact, and F3 opens the "anagrafica" form
    ''' and hides this one.
    ''' </summary>
    Private Sub DcContatti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcContatti.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf + " IdContatto, "
            sql = sql & vbCrLf + " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf + " FROM contatti "
            sql = sql & vbCrLf + " where "
            ' The typed text is passed through Controlla_Likestringa and wrapped in % on both
            ' sides. It matches anywhere in the company name, the badge, or both joined by a
            ' space.
            sql = sql & vbCrLf + " nomesocietà like '%" & Controlla_Likestringa(DcContatti.Text) & "%' "
            sql = sql & vbCrLf + " or badge like '%" & Controlla_Likestringa(DcContatti.Text) & "%' "
            sql = sql & vbCrLf + " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DcContatti.Text) & "%' "
            sql = sql & vbCrLf + " ORDER BY NomeSocietà  + ' ' + Badge"

            Call CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
            ' After a reload, the combo text is reset to the name stored for PD_Contatto. If
            ' CaricaValore raises an error, the assignment is skipped and the text stays as it
            ' was.
            On Error Resume Next
            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        End If

        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then

            sql = "SELECT  "
            sql = sql & vbCrLf + " IdContatto, "
            sql = sql & vbCrLf + " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf + " FROM contatti "
            sql = sql & vbCrLf + " ORDER BY NomeSocietà  + ' ' + Badge"

            Call CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)

        End If

        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            ' Ripeti is set and Id_Fornitore is cleared before the other form opens, for that form
            ' to read.
            Ripeti = True
            Id_Fornitore = 0

            Call LoadForm("anagrafica", True)
            Me.Hide()

        Else

        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen contact id in PD_Contatto. If no account is set, the account comes from
    ''' the contact through F_IdContoContatti and is shown in DCBItem. If an account is set but
    ''' F_UsaBadge is False for it, the account is replaced the same way. An account with F_UsaBadge
    ''' True is kept.
    ''' </summary>
    Private Sub DcContatti_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles DcContatti.SelectionChangeCommitted
        If DcContatti.SelectedValue Is Nothing Then
            Exit Sub
        End If

        On Error Resume Next
        PD_Contatto = DcContatti.SelectedValue
        DcContatti.Text = DcContatti.GetItemText(DcContatti.SelectedItem)

        If IsNothing.IsNt(PD_Conto) Then
            PD_Conto = F_IdContoContatti(PD_Contatto)
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
        Else
            If F_UsaBadge(PD_Conto) = False Then
                PD_Conto = F_IdContoContatti(PD_Contatto)
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
            End If
        End If
        Description.Focus()
    End Sub

    ''' <summary>
    ''' When F_UsaBadge(PD_Conto) is True, the current text is only selected. Otherwise, with an
    ''' account set, the list is reloaded and restricted by F_IdTipo(PD_Conto).
    ''' </summary>
    Private Sub DcContatti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcContatti.Enter
        On Error Resume Next
        If F_UsaBadge(PD_Conto) Then
            With DcContatti
                .Select(0, Len(.Text))
            End With
        Else

            If Not IsNothing.IsNt(PD_Conto) Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà FROM contatti"
                ' F_IdTipo's result is appended directly after "FROM contatti" with no separator,
                ' so it has to be a valid continuation of the query, such as an empty string or a
                ' WHERE clause.
                sql = sql & F_IdTipo(PD_Conto)
                sql = sql & vbCrLf + " ORDER BY NomeSocietà + ' ' + Badge"

                On Error Resume Next

                CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
                If Not IsNothing.IsNt(PD_Contatto) Then
                    DcContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
                End If
            Else

            End If
            With DcContatti
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    ''' <summary>
    ''' Gives the same account derivation as the selection handler for a keyboard confirmation. It
    ''' uses PD_Contatto as already stored and does not read the typed text.
    ''' </summary>
    Private Sub DcContatti_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcContatti.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            On Error Resume Next

            If IsNothing.IsNt(PD_Conto) Then
                PD_Conto = F_IdContoContatti(PD_Contatto)
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
            Else
                If F_UsaBadge(PD_Conto) = False Then
                    PD_Conto = F_IdContoContatti(PD_Contatto)
                    DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
                End If
            End If

            Description.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The On Error GoTo trap covers the currency assignment and the TempLgg update.
    ''' </summary>
    Private Sub DcValute_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles DcValute.SelectionChangeCommitted
        If DcValute.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error GoTo Errore
        PD_Val = DcValute.SelectedValue
        DcValute.Text = DcValute.GetItemText(DcValute.SelectedItem)
        ' The chosen currency is also written to this PC's TempLgg table. On any error the amount
        ' fields stay disabled and the error is shown.
        cn.Execute("update TempLgg" & NomePc & " set idValuta = " & PD_Val)
        ' The amount fields are enabled only once a currency id is present.
        If Not IsNothing.IsNt(PD_Val) Then
            Eurodepositi.Enabled = True
            ImportoDepositi.Enabled = True
            ImportoDepositi.Focus()
        End If
        Exit Sub

Errore:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Does nothing beyond resetting the cursor unless PD_ProgR is set and greater than 10000000.
    ''' PD_SedeCom comes from Sede_progetto. PD_SedeAmm falls back to the global site only when
    ''' PD_SedeCom is known and PD_SedeAmm is empty.
    ''' </summary>
    Private Sub DcValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcValute.Enter
        If IsNothing.IsNt(PD_ProgR) = False And PD_ProgR > 10000000 Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            On Error Resume Next
            PD_SedeCom = Sede_progetto(PD_ProgR)
            If IsNothing.IsNt(PD_SedeCom) = False Then
                If IsNothing.IsNt(PD_SedeAmm) Then
                    PD_SedeAmm = Identificasede.Id_SedeGlobale
                End If
            End If
            ' Refreshes the displayed texts of currency, sites and contact from their stored ids,
            ' so the combos show names that match the ids.
            DcValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            DcContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
            With DcValute
                .Select(0, Len(.Text))
            End With
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' This is the keyboard path of the currency choice. It requires a non-empty numeric PD_Val,
    ''' then performs the same TempLgg update as the selection handler and opens the amount fields.
    ''' </summary>
    Private Sub DcValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcValute.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNothing.IsNt(PD_Val) Or IsNumeric(PD_Val) = False Then Exit Sub
            cn.Execute("update TempLgg" & NomePc & " set idValuta = " & PD_Val)
            Eurodepositi.Enabled = True
            ImportoDepositi.Enabled = True
            ImportoDepositi.Focus()
        End If
    End Sub

    ''' <summary>
    ''' An empty invoice date is pre-filled from Data_report on entry.
    ''' </summary>
    Private Sub DataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFattura.Enter
        On Error Resume Next
        If IsNothing.IsNt(DataFattura.Text) Then
            DataFattura.Text = Data_report.Text
        End If
        With DataFattura
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' There are three outcomes. An invalid non-empty date keeps focus on DataFattura. When
    ''' formatting fails and the field is empty, focus moves on to Ref_Nr. A valid date is rewritten
    ''' in its formatted form and focus moves to Ref_Nr.
    ''' </summary>
    Private Sub DataFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim RitornoFormatta_data As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Dim DataFormattata As String = DataFattura.Text
            Call Formatta_data(DataFormattata, RitornoFormatta_data)
            If RitornoFormatta_data = False And IsNothing.IsNt(DataFattura.Text) = False Then
                DataFattura.Focus()
            ElseIf RitornoFormatta_data = False Then
                Ref_Nr.Focus()
            Else
                DataFattura.Text = DataFormattata
                Ref_Nr.Focus()
            End If
        End If

        ' KeyAscii is never changed in this handler, so this writes back the same character, and
        ' the zero test matches only a NUL key press.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the converted amount with Cambio from the currency name, the original amount and
    ''' the invoice date, rounded to two decimals. This happens only when the amount and the date
    ''' are present and PD_Val exceeds 1001.
    ''' </summary>
    Private Sub Eurodepositi_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Eurodepositi.DoubleClick

        If IsNothing.IsNt(ImportoDepositi.Text) = False And PD_Val > 1001 And IsNothing.IsNt(DataFattura.Text) = False Then
            Eurodepositi.Text = FormatNumber(Cambio(DcValute.Text, ImportoDepositi.Text, DataFattura.Text), 2)
            ImportoDepositi.Text = FormatNumber(ImportoDepositi.Text, 2)

        End If

    End Sub

    ''' <summary>
    ''' If the grid has rows and the field is empty, the field is pre-filled with the absolute value
    ''' of saldoeuro, so -150 becomes 150.00. The next step can overwrite that value: with PD_Val
    ''' 1001 it copies ImportoDepositi, and otherwise it converts through Cambio when the amount and
    ''' the invoice date exist.
    ''' </summary>
    Private Sub Eurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter
        On Error Resume Next
        If DataGrid2.RowCount > 0 Then
            If IsNothing.IsNt(Eurodepositi.Text) Then
                If saldoeuro.Text < 0 Then
                    Eurodepositi.Text = FormatNumber(saldoeuro.Text * -1, 2)
                Else
                    Eurodepositi.Text = saldoeuro.Text
                End If

            End If
        End If

        ' Under On Error Resume Next, an empty ImportoDepositi makes FormatNumber fail, and the
        ' statement is skipped, leaving the earlier value.
        If PD_Val = 1001 Then
            Eurodepositi.Text = FormatNumber(ImportoDepositi.Text, 2)
        Else
            If IsNothing.IsNt(ImportoDepositi.Text) = False And IsNothing.IsNt(DataFattura.Text) = False Then
                Eurodepositi.Text = FormatNumber(Cambio(DcValute.Text, ImportoDepositi.Text, DataFattura.Text), 2)
                ImportoDepositi.Text = FormatNumber(ImportoDepositi.Text, 2)
            End If
        End If


        With Eurodepositi
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Numeric input is normalised by ControllaVirgola and formatted to two decimals; with PD_Val
    ''' 1001 it is mirrored into ImportoDepositi. Non-numeric or empty input becomes 0.00.
    ''' </summary>
    Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If IsNumeric(Eurodepositi.Text) And IsNothing.IsNt(Eurodepositi.Text) = False Then
                ImportoConVirgola = Eurodepositi.Text
                ControllaVirgola(ImportoConVirgola)
                Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
                If PD_Val = 1001 Then
                    ImportoDepositi.Text = FormatNumber(CStr(CDbl(ImportoConVirgola)), 2)
                End If
                Europrelievi.Text = FormatNumber(0, 2)
            Else
                Eurodepositi.Text = FormatNumber(0, 2)
            End If

            On Error Resume Next
            ' A positive amount in either field means a deposit. The withdrawal fields are zeroed
            ' before saving so the record carries only one side. With no positive amount, focus
            ' moves to Europrelievi so a withdrawal can be entered instead.
            If Eurodepositi.Text > 0 Or ImportoDepositi.Text > 0 Then
                Europrelievi.Text = 0
                ImportoPrelievi.Text = 0
                ' Errore is cleared before Salvataggio, so only a failure that Salvataggio itself
                ' signals stops the follow-up steps.
                Errore = False
                Call Salvataggio()
                If Errore = False Then
                    ' After a save, when saldoeuro and saldo are empty but Eurodare (or otherwise
                    ' Dare) has a value, the user is asked S_Salvo. Yes runs Command1_Click and
                    ' returns to Data for a new entry, while No calls Prepara_inserimento and
                    ' returns to DCBItem for another line.
                    If IsNothing.IsNt(saldoeuro.Text) And IsNothing.IsNt(saldo.Text) And IsNothing.IsNt(Eurodare.Text) = False Then
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Risposta = MsgBox(S_Salvo(), MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                        If Risposta = MsgBoxResult.Yes Then
                            Call Command1_Click(Command1, New System.EventArgs())
                            Data.Enabled = True
                            Data.Focus()
                            Exit Sub
                        Else
                            Call Prepara_inserimento()
                            DCBItem.Enabled = True
                            DCBItem.Focus()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                        End If
                    ElseIf IsNothing.IsNt(saldoeuro.Text) And IsNothing.IsNt(saldo.Text) And IsNothing.IsNt(Dare.Text) = False Then

                        Me.Cursor = System.Windows.Forms.Cursors.Default

                        Risposta = MsgBox(S_Salvo(), MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                        If Risposta = MsgBoxResult.Yes Then
                            Call Command1_Click(Command1, New System.EventArgs())
                            Data.Enabled = True
                            Data.Focus()
                            Exit Sub
                        Else
                            Call Prepara_inserimento()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            DCBItem.Enabled = True
                            DCBItem.Focus()
                        End If
                    Else
                        ' In every other case, the form is reset for another line without asking.
                        Call Prepara_inserimento()
                        DCBItem.Enabled = True
                        DCBItem.Focus()
                    End If
                End If
            Else
                Europrelievi.Enabled = True
                Europrelievi.Focus()
            End If
        End If
    End Sub
End Class
