' Handles keyboard entry and buttons for a staff-cost form in which Enter or Tab moves through a
' fixed chain of fields: the project, site, staff, function, contribution type, item and currency
' combos, then DataStart, DataFine, Anno, salario, Diaria, ImportoNetto and the twelve Mese boxes.
' Each amount box is rewritten with two decimals by passing its text through the shared
' ImportoConVirgola field and ControllaVirgola before FormatNumber. Every Mese box calls TotAnnuo
' on Enter or Tab, so Importo is rebuilt from all twelve months after each edit. Leaving Mese11,
' or clicking Command2, runs TotAnnuo, Salvataggio and Azzera in that order; Azzera sets
' Id_Personale and the C_ selection ids back to 0 and returns focus to DataCombo3. Ridimensiona
' runs again after load, after a project or site choice, after Delete in the first three combos,
' after Anno entry and after a deletion.
Partial Friend Class Personale
    Inherits System.Windows.Forms.Form

    Private Sub ImportoNetto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoNetto.KeyPress
        ' The key is read as a character code so it can be compared with 13 and 9. It is written
        ' back into KeyChar at the end of the handler.
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab
            ' IsNumeric follows the current culture, so a value such as 1500,5 passes under
            ' comma-decimal settings.
            If IsNumeric(ImportoNetto.Text) Then
                ' ImportoConVirgola is a form-level field shared by every amount box. It is
                ' reassigned from this box before each use, so no value carries over from another
                ' field.
                ImportoConVirgola = ImportoNetto.Text
                ' FormatNumber below reads ImportoConVirgola after ControllaVirgola has run. Any
                ' change that call makes to the shared field is what gets displayed.
                ControllaVirgola(ImportoConVirgola)
                ' FormatNumber converts the text with the current culture and always shows two
                ' decimals; for example, 1500 becomes 1.500,00 under comma-decimal settings with
                ' grouping.
                ImportoNetto.Text = FormatNumber(ImportoConVirgola, 2)
                Mese0.Focus()
            Else
                ' Invalid text becomes 0,00 and focus stays here. Mese0 is reached only after a
                ' value that IsNumeric accepts.
                ImportoNetto.Text = FormatNumber(0, 2)
            End If
        End If
        ' KeyAscii is not changed above, so the original key is written back unchanged.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Runs when the salary box gains focus and selects its whole text, as the Mese boxes do.
    ''' </summary>
    Private Sub Salario_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles salario.Enter
        ' Errors while selecting the text are ignored, so entering the field never shows an error.
        On Error Resume Next
        With salario
            .SelectionStart = 0
            .SelectionLength = Len(salario.Text)
        End With
    End Sub
    Private Sub Salario_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles salario.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))

        ' Enter or Tab commits the salary. Any other key is left to the TextBox.
        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            If IsNumeric(salario.Text) Then
                ImportoConVirgola = salario.Text
                ControllaVirgola(ImportoConVirgola)
                ' Numeric text goes through ControllaVirgola and FormatNumber in the same way as
                ' ImportoNetto.
                salario.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ' Non-numeric text is replaced with zero shown to two decimals.
                salario.Text = FormatNumber(0, 2)
            End If
            ' The text is formatted again from the string just written, which reads back under the
            ' same culture.
            salario.Text = FormatNumber(salario.Text, 2)
            ' Unlike the net amount, the salary moves on to Diaria whether or not the text was
            ' numeric.
            Diaria.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Selecting the whole text on entry makes the next keystroke replace the old amount instead of
    ''' appending to it.
    ''' </summary>
    Private Sub Mese0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese0.Enter
        With Mese0
            .SelectionStart = 0
            .SelectionLength = Len(Mese0.Text)
        End With
    End Sub
    Private Sub Mese0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese0.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))

        ' Enter or Tab commits the first month. Every later Mese handler follows this same pattern
        ' and moves focus on by one box.
        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            ' Text that IsNt flags is replaced by 0,00 instead of being formatted.
            If Not IsNt(Mese0.Text) Then
                ' Month text goes through the same ImportoConVirgola and ControllaVirgola path as
                ' the other amounts.
                ImportoConVirgola = Mese0.Text
                ControllaVirgola(ImportoConVirgola)
                Mese0.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ' IsNt is the test used for months, whereas salario, ImportoNetto and Diaria use
                ' IsNumeric.
                Mese0.Text = FormatNumber(0, 2)
            End If
            ' Runs after this month's text has been rewritten, so the total reads the formatted
            ' value.
            TotAnnuo()
            ' Focus goes to Mese1, so entering the months in order fills the year left to right.
            Mese1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese1.Enter
        With Mese1
            .SelectionStart = 0
            .SelectionLength = Len(Mese1.Text)
        End With
    End Sub
    ''' <summary>
    ''' Commits the second month, refreshes the total, then moves to Mese2.
    ''' </summary>
    Private Sub Mese1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            ' Same rule as Mese0: only text that IsNt does not flag is formatted.
            If Not IsNt(Mese1.Text) Then
                ImportoConVirgola = Mese1.Text
                ControllaVirgola(ImportoConVirgola)
                Mese1.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese1.Text = FormatNumber(0, 2)

            End If
            TotAnnuo()
            ' Next box in the month chain.
            Mese2.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese2.Enter
        With Mese2
            .SelectionStart = 0
            .SelectionLength = Len(Mese2.Text)
        End With
    End Sub
    ''' <summary>
    ''' Commits the third month and moves to Mese3.
    ''' </summary>
    Private Sub Mese2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            If Not IsNt(Mese2.Text) Then
                ImportoConVirgola = Mese2.Text
                ControllaVirgola(ImportoConVirgola)
                Mese2.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese2.Text = FormatNumber(0, 2)
            End If
            ' The total is rebuilt after this month's text has been replaced.
            TotAnnuo()
            Mese3.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese3.Enter
        With Mese3
            .SelectionStart = 0
            .SelectionLength = Len(Mese3.Text)

        End With
    End Sub
    ''' <summary>
    ''' Commits the fourth month and moves to Mese4.
    ''' </summary>
    Private Sub Mese3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            If Not IsNt(Mese3.Text) Then
                ImportoConVirgola = Mese3.Text
                ControllaVirgola(ImportoConVirgola)
                Mese3.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese3.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese4.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese4.Enter
        With Mese4
            .SelectionStart = 0
            .SelectionLength = Len(Mese4.Text)
        End With
    End Sub
    ''' <summary>
    ''' Commits the fifth month and moves to Mese5.
    ''' </summary>
    Private Sub Mese4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            If Not IsNt(Mese4.Text) Then
                ImportoConVirgola = Mese4.Text
                ControllaVirgola(ImportoConVirgola)
                Mese4.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese4.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese5.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese5.Enter
        With Mese5
            .SelectionStart = 0
            .SelectionLength = Len(Mese5.Text)
        End With
    End Sub
    ''' <summary>
    ''' Commits the sixth month and moves to Mese6.
    ''' </summary>
    Private Sub Mese5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            If Not IsNt(Mese5.Text) Then
                ImportoConVirgola = Mese5.Text
                ControllaVirgola(ImportoConVirgola)
                Mese5.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese5.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese6.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese6.Enter
        With Mese6
            .SelectionStart = 0
            .SelectionLength = Len(Mese6.Text)
        End With
    End Sub
    ''' <summary>
    ''' Commits the seventh month and moves to Mese7.
    ''' </summary>
    Private Sub Mese6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            If Not IsNt(Mese6.Text) Then
                ImportoConVirgola = Mese6.Text
                ControllaVirgola(ImportoConVirgola)
                Mese6.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese6.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese7.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese7.Enter
        With Mese7
            .SelectionStart = 0
            .SelectionLength = Len(Mese7.Text)
        End With
    End Sub
    ''' <summary>
    ''' Commits the eighth month and moves to Mese8.
    ''' </summary>
    Private Sub Mese7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese7.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            If Not IsNt(Mese7.Text) Then
                ImportoConVirgola = Mese7.Text
                ControllaVirgola(ImportoConVirgola)
                Mese7.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese7.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese8.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese8.Enter
        With Mese8
            .SelectionStart = 0
            .SelectionLength = Len(Mese8.Text)
        End With
    End Sub
    ''' <summary>
    ''' Commits the ninth month and moves to Mese9.
    ''' </summary>
    Private Sub Mese8_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese8.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            If Not IsNt(Mese8.Text) Then
                ImportoConVirgola = Mese8.Text
                ControllaVirgola(ImportoConVirgola)
                Mese8.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese8.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese9.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese9_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese9.Enter
        With Mese9
            .SelectionStart = 0
            .SelectionLength = Len(Mese9.Text)
        End With
    End Sub
    ''' <summary>
    ''' Commits the tenth month and moves to Mese10.
    ''' </summary>
    Private Sub Mese9_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese9.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            If Not IsNt(Mese9.Text) Then
                ImportoConVirgola = Mese9.Text
                ControllaVirgola(ImportoConVirgola)
                Mese9.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese9.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese10.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese10_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese10.Enter
        With Mese10
            .SelectionStart = 0
            .SelectionLength = Len(Mese10.Text)
        End With
    End Sub
    ''' <summary>
    ''' Commits the eleventh month and moves to Mese11.
    ''' </summary>
    Private Sub Mese10_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese10.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            If Not IsNt(Mese10.Text) Then
                ImportoConVirgola = Mese10.Text
                ControllaVirgola(ImportoConVirgola)
                Mese10.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese10.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese11.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese11_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese11.Enter
        With Mese11
            .SelectionStart = 0
            .SelectionLength = Len(Mese11.Text)
        End With
    End Sub
    ''' <summary>
    ''' Commits the last month. Instead of moving focus on, it saves the record and clears the form.
    ''' </summary>
    Private Sub Mese11_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese11.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        ' Unlike Command2, this path calls Azzera without checking Errore after Salvataggio.
        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio Or Tab

            If Not IsNt(Mese11.Text) Then
                ImportoConVirgola = Mese11.Text
                ControllaVirgola(ImportoConVirgola)
                Mese11.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese11.Text = FormatNumber(0, 2)
            End If

            ' The total is recomputed before saving so that the stored record includes the last
            ' month.
            TotAnnuo()
            ' By this point Mese11 has been formatted and summed, so the saved total covers all
            ' twelve months.
            Salvataggio()
            ' Clearing comes after saving; in the other order the blank form would be saved.
            Azzera()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the whole year from all twelve boxes rather than adding only the last entry, so
    ''' correcting an earlier month also corrects the total.
    ''' </summary>
    Private Sub TotAnnuo()
        ' Any failing statement is skipped and the next one runs. A month that CDbl cannot read is
        ' therefore left out of the total, and Importo keeps the partial sum built so far.
        On Error Resume Next

        ' Empty or rejected months are written as 0,00 before summing. Months not reached yet also
        ' show 0,00, and every CDbl below gets a value.
        If IsNt(Mese0.Text) Then Mese0.Text = "0,00"
        If IsNt(Mese1.Text) Then Mese1.Text = "0,00"
        If IsNt(Mese2.Text) Then Mese2.Text = "0,00"
        If IsNt(Mese3.Text) Then Mese3.Text = "0,00"
        If IsNt(Mese4.Text) Then Mese4.Text = "0,00"
        If IsNt(Mese5.Text) Then Mese5.Text = "0,00"
        If IsNt(Mese6.Text) Then Mese6.Text = "0,00"
        If IsNt(Mese7.Text) Then Mese7.Text = "0,00"
        If IsNt(Mese8.Text) Then Mese8.Text = "0,00"
        If IsNt(Mese9.Text) Then Mese9.Text = "0,00"
        If IsNt(Mese10.Text) Then Mese10.Text = "0,00"
        If IsNt(Mese11.Text) Then Mese11.Text = "0,00"


        ' The running sum is kept in Importo's own text. Each step reads it back with CDbl and
        ' writes the plain Double string, so the value round-trips in the current culture.
        Importo.Text = 0
        ' The + 0 terms leave the value unchanged, so each line adds one month. For example, with
        ' Mese0 at 1.000,50 under comma-decimal settings, Importo.Text becomes 1000,5 after this
        ' line.
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese0.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese1.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese2.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese3.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese4.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese5.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese6.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese7.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese8.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese9.Text) + 0)
        ' Under On Error Resume Next, a failed CDbl on a month leaves Importo.Text as it was.
        ' Summing then continues from the previous partial total.
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese10.Text) + 0)
        ' Only this last step is formatted, and with no digit count, so the total's decimals and
        ' grouping follow the regional settings rather than the fixed two decimals used for each
        ' month. For example, 1.000,50 plus 200,25 with every other month at 0,00 sums to 1200,75
        ' and shows as 1.200,75 under comma-decimal settings.
        Importo.Text = FormatNumber(CDbl(Importo.Text) + 0 + (CDbl(Mese11.Text) + 0))
    End Sub

    Private Sub Personale_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        ' A failing loader is skipped, so the other combos are still filled and Ridimensiona still
        ' runs.
        On Error Resume Next
        ' TraduciFormPersonale runs before the combos are loaded.
        TraduciFormPersonale()
        CaricaCBProject(DcProgetto, False)
        CaricaCBSedi(ComboSede)
        ' DataCombo1 shows DescrizioneFunzione and returns IdFunzione as its SelectedValue, which
        ' DataCombo1_SelectionChangeCommitted stores in C_funzione.
        CaricaCB(DataCombo1, "SELECT IdFunzione, DescrizioneFunzione FROM funzione ORDER BY DescrizioneFunzione", "DescrizioneFunzione", "IdFunzione")
        ' DataCombo2 returns IdTipoContributo, which its SelectionChangeCommitted handler stores
        ' in C_contratto.
        CaricaCB(DataCombo2, "SELECT IdTipoContributo, TipoContributo FROM tipocontributo ORDER BY TipoContributo", "TipoContributo", "IdTipoContributo")
        CaricaCBStaff(DataCombo3)
        CaricaCBValute(DCValute)
        ' Id_Personale starts at 0, the same value Azzera sets. Command3 tests it with IsNt before
        ' deleting anything.
        Id_Personale = 0
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Resets the record-level ids and fields but leaves C_Progetto, C_Sede, DcProgetto, ComboSede
    ''' and Anno as they are, so the next entry keeps the current project and site.
    ''' </summary>
    Private Sub Azzera()
        Id_Personale = 0
        C_Contatto = 0
        C_funzione = 0
        C_contratto = 0
        C_Conto = 0
        C_Valuta = 0
        DataCombo1.Text = ""
        DataCombo2.Text = ""
        DataCombo3.Text = ""
        DCBItem.Text = ""
        DCValute.Text = ""
        DataStart.Text = ""
        DataFine.Text = ""
        Diaria.Text = ""
        salario.Text = ""
        ImportoNetto.Text = ""
        Importo.Text = ""
        Annullamento.CheckState = CheckState.Unchecked
        ' The twelve month boxes are cleared in one loop. TotAnnuo writes 0,00 back into any of
        ' them that IsNt flags.
        For Each Mese As TextBox In {Mese0, Mese1, Mese2, Mese3, Mese4, Mese5, Mese6, Mese7, Mese8, Mese9, Mese10, Mese11}
            Mese.Text = ""
        Next
        ' Focus returns to the staff combo, the first field of a new entry once project and site
        ' are kept.
        DataCombo3.Focus()
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Azzera()
    End Sub

    ''' <summary>
    ''' Computes the total first so that Salvataggio reads an up-to-date Importo.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        TotAnnuo()
        Salvataggio()
        ' The form is cleared only when Errore is 0 after Salvataggio returns, so the entered
        ' values stay on screen otherwise.
        If Errore = 0 Then Azzera()
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' Nothing is deleted while Id_Personale is a value that IsNt flags.
        If IsNt(Id_Personale) Then Exit Sub
        ' AB_Cancella must be True before the confirmation prompt is shown.
        If AB_Cancella = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        ' The row is deleted only when the user answers Yes. Any other answer leaves the form
        ' untouched.
        If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            ' Apri_Cs is called before cs.CreateCommand, and cs is closed right after the single
            ' ExecuteNonQuery.
            Apri_Cs()
            Dim Cancella As System.Data.SqlClient.SqlCommand = cs.CreateCommand
            Cancella.CommandText = "delete from personale where idpersona = @IdPersona"
            ' Id_Personale is sent as a parameter rather than joined into the SQL text.
            Cancella.Parameters.AddWithValue("@IdPersona", Id_Personale)
            Cancella.ExecuteNonQuery()
            cs.Close()
            ' Azzera resets Id_Personale to 0, so a second click on Command3 stops at the IsNt
            ' check.
            Azzera()
            ' Ridimensiona runs after the row is removed, as it does after each filter change on
            ' this form.
            Ridimensiona()
        End If
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' Close_rrcd is called before the form closes.
        Close_rrcd()
        Me.Close()
    End Sub

    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        Visualizza()
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        ' The Return key in the grid does the same as a double-click.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Return Then Visualizza()
    End Sub

    Private Sub Anno_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Anno.KeyPress
        ' Enter or Tab in Anno is consumed, Ridimensiona runs, and entry continues at salario.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            eventArgs.Handled = True
            Ridimensiona()
            salario.Focus()
        End If
    End Sub

    Private Sub Filtro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter, ComboSede.Enter, DataCombo1.Enter, DataCombo2.Enter, DataCombo3.Enter, DCBItem.Enter, DCValute.Enter, DataStart.Enter, DataFine.Enter, Diaria.Enter
        ' A late-bound call on the sender selects its whole text, so typing replaces the old
        ' value. This one handler serves combos and text boxes alike.
        eventSender.SelectAll()
    End Sub

    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        ' A commit with no selected value leaves the stored id and the text unchanged.
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        ' The project id is kept in C_Progetto before CaricaConti runs.
        C_Progetto = DcProgetto.SelectedValue
        ' The visible text is set from the chosen item so it matches the id just stored.
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        CaricaConti()
        Ridimensiona()
        ComboSede.Focus()
    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        ' The site id goes to C_Sede, and Ridimensiona runs again with the new site.
        C_Sede = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        Ridimensiona()
        DataCombo3.Focus()
    End Sub

    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        ' The chosen staff id goes to C_Contatto. Focus moves on to the function combo.
        C_Contatto = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        DataCombo1.Focus()
    End Sub

    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        ' The function id goes to C_funzione. Focus moves to the contribution type combo.
        C_funzione = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        DataCombo2.Focus()
    End Sub

    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        ' The contribution type id goes to C_contratto. Focus moves to DCBItem.
        C_contratto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        DCBItem.Focus()
    End Sub

    Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then Exit Sub
        ' The item id goes to C_Conto. Focus moves to the currency combo.
        C_Conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        DCValute.Focus()
    End Sub

    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then Exit Sub
        ' The currency id goes to C_Valuta. Focus moves to DataStart, the first date field.
        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
        DataStart.Focus()
    End Sub

    Private Sub Combo_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress, ComboSede.KeyPress, DataCombo1.KeyPress, DataCombo2.KeyPress, DataCombo3.KeyPress, DCBItem.KeyPress, DCValute.KeyPress
        ' Enter or Tab is consumed and focus moves to the next tab stop, wrapping round at the
        ' end.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            Me.SelectNextControl(eventSender, True, True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Only the project, site and function combos are handled. Delete without Shift clears their
    ''' stored id and text.
    ''' </summary>
    Private Sub Combo_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp, ComboSede.KeyUp, DataCombo1.KeyUp
        ' Shift is compared with 0, so the branch runs only when Shift is not held.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            If eventSender Is DcProgetto Then C_Progetto = 0
            If eventSender Is ComboSede Then C_Sede = 0
            If eventSender Is DataCombo1 Then C_funzione = 0
            ' The text is cleared through a late-bound call on the sender, and Ridimensiona then
            ' runs without that filter.
            eventSender.Text = ""
            Ridimensiona()
        End If
    End Sub

    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataStart.KeyPress, DataFine.KeyPress
        Dim Cancel As Boolean
        Dim appoggio As String
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            eventArgs.Handled = True
            ' The text is copied into appoggio so Formatta_data can work on the copy together with
            ' Cancel.
            appoggio = eventSender.Text
            Call Formatta_data(appoggio, Cancel)
            ' When Cancel comes back True, the text from appoggio is put back into the box and
            ' focus moves on. Otherwise the text is selected so it can be typed again.
            If Cancel = True Then
                eventSender.Text = appoggio
                If eventSender Is DataStart Then
                    ' Anno takes the year of the start date, read through CDate from the text just
                    ' written. For example, a start date in 2023 sets Anno to 2023.
                    Anno.Text = Year(CDate(DataStart.Text))
                    DataFine.Focus()
                Else
                    ' After the end date, entry goes on to Anno. Its handler then moves to
                    ' salario.
                    Anno.Focus()
                End If
            Else
                eventSender.SelectAll()
            End If
        End If
    End Sub

    Private Sub Diaria_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Diaria.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            eventArgs.Handled = True
            ' The daily allowance follows the same rule as salario: numeric text is formatted to
            ' two decimals, and anything else becomes zero.
            If IsNumeric(Diaria.Text) Then
                ImportoConVirgola = Diaria.Text
                ControllaVirgola(ImportoConVirgola)
                Diaria.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Diaria.Text = FormatNumber(0, 2)
            End If
            ' Focus moves on to the net amount, whose handler leads to Mese0.
            ImportoNetto.Focus()
        End If
    End Sub
End Class
