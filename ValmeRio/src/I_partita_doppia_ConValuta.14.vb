' Walks the user through one posting on the currency screen: the dates, contact, description and
' currency fields are filled in order with Enter or Tab, and each handler checks its value before
' moving focus on. Each date is rewritten by Formatta_data and checked against the report project
' and the global site. Choosing a contact or a currency sets the shared C_Contatto and C_Valuta,
' which later handlers and the currency conversion read. Deleting a line removes it from this
' workstation's TempLgg table, then calls Ridimensiona, Calcola_balance and Prepara_inserimento in
' that order.
Partial Friend Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form

    ' The handlers of the buttons and of the header, contact and currency fields, as their twins on
    ' I_PD and I_partita_doppiaAmantiXls do them.

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        'Cancella record in temporaneo
        If MsgBox(S_SicuroCancella(), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            ' The row is checked only after the user confirms, so with no current row a Yes answer
            ' does nothing.
            If DataGrid2.CurrentRow Is Nothing Then Exit Sub
            ' From here errors are skipped, so a failed delete still reloads the grid and
            ' recalculates.
            On Error Resume Next
            ' Cell 0 is the hidden IDTransazione column that Ridimensiona selects first. Because
            ' the table name ends in NomePc, only this workstation's scratch lines can be deleted.
            sql = "delete  FROM TempLgg" & NomePc & " where idtransazione=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value
            cn.Execute(sql)
            ' Ridimensiona rebinds the grid from the table, so the deleted line is gone before
            ' Calcola_balance runs.
            Ridimensiona()
            Calcola_balance()
            Prepara_inserimento()
        End If
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Close()
        ' The shared entry number, site and row are set to 0 once Close returns.
        N_transizione = 0
        Sede_Passaggio = 0
        N_riga = 0
    End Sub

    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        ' A new posting starts again from the project, which the last save disabled.
        DcProgetto.Enabled = True
        DcProgetto.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
        Prepara_inserimento()
        DcProgetto.Focus()
    End Sub

    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        With Data
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        ' 13 is Enter and 9 is Tab. Any other key is left to the text box.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim RitornoFormatta_data As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Dim DataFormattata As String = Data.Text
            ' Formatta_data hands back the rewritten text in DataFormattata and its success in
            ' RitornoFormatta_data.
            Call Formatta_data(DataFormattata, RitornoFormatta_data)
            ' If the text cannot be read as a date, it is selected again and focus stays in Data.
            If RitornoFormatta_data = False Then
                With Data
                    .Select(0, Len(.Text))
                End With
                Exit Sub
            End If
            Data.Text = DataFormattata
            ' The definitive-date check applies only when a report project is set.
            If IsNothing.IsNt(C_ProgettoRendiconto) = False Then
                If Not DataDefinitivaLeggi(CDate(Data.Text)) Then
                    MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                    Data.Focus()
                    Exit Sub
                End If
            End If
            Data_report.Focus()
        End If
    End Sub

    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        On Error Resume Next
        ' Entering Data_report checks Data again, so reaching Data_report with the mouse still
        ' sends an invalid date back to Data.
        If IsDate(Data.Text) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Data.Focus()
        Else
            If Not ControllaDate(CDate(Data.Text), CDate(Data.Text), C_ProgettoRendiconto, Identificasede.Id_SedeGlobale) Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                Data.Focus()
            Else
                ' A report date that is not a date, or still holds today's date from Load, counts
                ' as untouched and takes the value of Data.
                If IsDate(Data_report.Text) = False Or CDate(Data_report.Text) = Today Then
                    Data_report.Text = Data.Text
                End If
                With Data_report
                    .Select(0, Len(.Text))
                End With
            End If
        End If
    End Sub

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
            ' Both dates are checked together. A failure sends focus to Data, not Data_report.
            If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Identificasede.Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                Data.Focus()
                Exit Sub
            End If
            ' A date outside the project's validity only warns, and the handler still goes on to
            ' open the entry fields.
            If DataValiditaProgetto(CDate(Data_report.Text), C_ProgettoRendiconto) = False Then
                MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
            End If
            ' Frame2, disabled in Load, becomes usable only after a report date passes the checks
            ' above.
            Frame2.Enabled = True
            DataGrid2.Visible = True
            ' A blank invoice date defaults to the report date.
            If IsNothing.IsNt(DataFattura.Text) Then
                DataFattura.Text = DataFormattata
            End If
            DCBItem.Focus()
        End If
    End Sub

    Private Sub DataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFattura.Enter
        On Error Resume Next
        If IsNothing.IsNt(DataFattura.Text) Then
            DataFattura.Text = Data_report.Text
        End If
        With DataFattura
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim RitornoFormatta_data As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Dim DataFormattata As String = DataFattura.Text
            Call Formatta_data(DataFormattata, RitornoFormatta_data)
            ' An invoice date that cannot be read keeps focus only if some text was typed. A blank
            ' invoice date is allowed and moves on to Ref_Nr.
            If RitornoFormatta_data = False And IsNothing.IsNt(DataFattura.Text) = False Then
                DataFattura.Focus()
            ElseIf RitornoFormatta_data = False Then
                Ref_Nr.Focus()
            Else
                DataFattura.Text = DataFormattata
                Ref_Nr.Focus()
            End If
        End If
    End Sub

    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
        ' Description cannot be reached without an account, so focus goes back to DCBItem.
        If IsNothing.IsNt(C_Conto) Then
            DCBItem.Focus()
        Else
            With Description
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' An empty description keeps focus here, and NumeroFattura stays out of reach.
            If IsNothing.IsNt(Description.Text) Then Exit Sub
            Ref_Nr.Enabled = True
            NumeroFattura.Focus()
        End If
    End Sub

    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If Not IsNt(C_Conto) Then
            If Not F_UsaBadge(C_Conto) Then
                ' For accounts without badges, the list is rebuilt with the text from F_IdTipo
                ' appended right after the table name. For badge accounts the current list is
                ' kept.
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + ISNULL(Badge, '') as nomesocietà From contatti" & F_IdTipo(C_Conto)
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + ISNULL(Badge, '')"
                CaricaCB2(DataCombo2, sql, "nomesocietà", "idcontatto")
                If Not IsNt(C_Contatto) Then
                    DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + ISNULL(Badge, '')", "idcontatto", C_Contatto)
                End If
            End If
        End If
        With DataCombo2
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            ' Enter with no contact chosen keeps focus in the combo.
            If IsNt(C_Contatto) Then DataCombo2.Focus() : Exit Sub
            ' A null account becomes 0 before F_UsaBadge is asked. The same step happens in
            ' SelectionChangeCommitted.
            If IsNt(C_Conto) Then C_Conto = 0
            If F_UsaBadge(C_Conto) Then N_Badge = F_Badge(C_Contatto)
            Description.Enabled = True
            Description.Focus()
        End If
    End Sub

    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        ' F8 without Shift runs a search on what is typed in the combo.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            'ricerca contatto
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + ISNULL(Badge, '') as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' The typed text is matched anywhere in the name, the badge, or the name plus badge,
            ' after it passes through Controlla_Likestringa.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa((DataCombo2.Text)) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa((DataCombo2.Text)) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa((DataCombo2.Text)) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + ISNULL(Badge, '')"
            CaricaCB2(DataCombo2, sql, "nomesocietà", "idcontatto")
        End If
    End Sub

    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        ' A null SelectedValue means no item was chosen, and C_Contatto keeps its previous value.
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        C_Contatto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        If IsNt(C_Conto) Then C_Conto = 0
        If F_UsaBadge(C_Conto) Then N_Badge = F_Badge(C_Contatto)
        Description.Enabled = True
        Description.Focus()
    End Sub

    Private Sub DataCombo3_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo3.Enter
        With DataCombo3
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo3_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            ' Enter moves on to the amount only once a currency id is set.
            If Not IsNt(C_Valuta) Then
                ImportoDepositi.Focus()
            Else
                DataCombo3.Focus()
            End If
        End If
    End Sub

    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        If Not IsNt(C_Valuta) Then
            ImportoDepositi.Focus()
        Else
            DataCombo3.Focus()
        End If
    End Sub

    Private Sub Eurodepositi_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Eurodepositi.DoubleClick
        ' The conversion runs only for currency ids above 1001 and only when an amount and an
        ' invoice date are present. Cambio receives the currency name, the amount and the invoice
        ' date. Because TriState.False drops the leading zero, a result of 0.5 shows as ".50".
        If Not IsNothing.IsNt(ImportoDepositi.Text) And C_Valuta > 1001 And Not IsNothing.IsNt(DataFattura.Text) Then
            Eurodepositi.Text = FormatNumber(Cambio(DataCombo3.Text, ImportoDepositi.Text, DataFattura.Text), 2, TriState.False)
            ImportoDepositi.Text = FormatNumber(ImportoDepositi.Text, 2, TriState.False)
        End If
    End Sub
End Class
