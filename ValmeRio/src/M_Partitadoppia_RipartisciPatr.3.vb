' Handles keyboard and focus events for the entry fields of a form that moves an amount from an
' origin project into a reporting project. Pressing Enter or Tab in a field checks its content,
' rewrites it in normalised form and moves focus on. The fields are therefore filled in a chain:
' origin date, origin report date, origin amount, description, project, then date, report date and
' amount. Dates go through Formatta_data and are then checked against the projects held in
' C_progettoOrigine and C_ProgettoRendiconto. Double-clicking either grid records the scroll and
' row position in shared fields before the chosen row is loaded.
Partial Friend Class M_Partitadoppia_RipartisciPatr
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' On Enter (13) or Tab (9), a numeric entry passes through ControllaVirgola via the shared
	''' ImportoConVirgola, is shown with two decimals, and focus moves to Description. Any other
	''' entry is reset to zero and focus stays here. Either way VisualizzaProporzione and
	''' Calcola_balance run afterwards, so they always see the amount just written back.
	''' </summary>
	Private Sub DareOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DareOrigine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(DareOrigine.Text) And Not IsNt(DareOrigine.Text) Then
                ImportoConVirgola = DareOrigine.Text
                ControllaVirgola(ImportoConVirgola)
                ' FormatNumber with 2 digits renders the value with two decimal places using the
                ' current locale's separators, so 1234.5 becomes 1234.50 plus grouping.
                DareOrigine.Text = FormatNumber(ImportoConVirgola, 2)
                Description.Focus()
            Else
                DareOrigine.Text = FormatNumber(0, 2)
                DareOrigine.Focus()
            End If
            VisualizzaProporzione()
            Calcola_balance()
        End If
        ' The key is written back unchanged, so the typed character still reaches the box; Handled
        ' is set only when the character itself is the null character.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Copies the origin amount into Dare whenever focus leaves, including by mouse, so Dare
    ''' follows DareOrigine; text that is not a number copies zero.
    ''' </summary>
    Private Sub DareOrigine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DareOrigine.Leave
        If IsNumeric(DareOrigine.Text) AndAlso Not IsNt(DareOrigine.Text) Then
            Dare.Text = FormatNumber(DareOrigine.Text, 2)
        Else
            Dare.Text = FormatNumber(0, 2)
        End If
    End Sub

    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        ' An empty date defaults to the origin date, and the whole text is then selected so typing
        ' replaces it.
        If IsNt(Data.Text) Then Data.Text = DataOrigine.Text
        With Data
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Formatta_data normalises the text in dataTesto, and this handler relies on res to report
    ''' whether that worked. On failure the text is selected for retyping. On success the date is
    ''' checked by controllaDate for the reporting project and the branch, with the same date given
    ''' as both start and end.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim res As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Dim dataTesto As String = Data.Text
            Formatta_data(dataTesto, res)
            If Not res Then
                With Data
                    .Select(0, Len(.Text))
                End With
                Data.Focus()
            Else
                Data.Text = dataTesto
                If Not controllaDate(CDate(Data.Text), CDate(Data.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data.Focus()
                Else
                    Data_report.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Entry is refused until Data holds a valid date, and focus is sent back there. Otherwise an
    ''' empty report date defaults to Data. On Error Resume Next lets the handler carry on past any
    ''' error in these steps.
    ''' </summary>
    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        On Error Resume Next
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
        Else
            If IsNt(Data_report.Text) And Not IsNt(Data.Text) Then
                Data_report.Text = Data.Text
            End If
            With Data_report
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim res As Boolean
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim dataTesto As String
        If KeyAscii = 13 Or KeyAscii = 9 Then
            dataTesto = Data_report.Text
            Formatta_data(dataTesto, res)
            If Not res Then
                With Data_report
                    .Select(0, Len(.Text))
                End With
                Data_report.Focus()
            Else
                Data_report.Text = dataTesto
                ' A report date outside the project's validity only warns; focus moves to Importo
                ' in both branches.
                If Not DataValiditaProgetto(CDate(Data_report.Text), C_ProgettoRendiconto) Then
                    MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                    Importo.Focus()
                Else
                    Importo.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
        With Description
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter or Tab, the text is stored in C_descrizione. A nonempty description then enables
    ''' and focuses the project combo, while an empty one leaves focus where it is.
    ''' </summary>
    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            C_descrizione = Description.Text
            If IsNt(C_descrizione) Then
            Else
                DcProgetto.Enabled = True
                DcProgetto.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only nonempty text is stored, so leaving a cleared field keeps the description saved
    ''' earlier.
    ''' </summary>
    Private Sub Description_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Leave
        If Not IsNt(Description.Text) Then
            C_descrizione = Description.Text
        End If
    End Sub

    ''' <summary>
    ''' PosDgv1 is reset to 0 before reading CurrentRow. If no row is current, the error is skipped
    ''' by On Error Resume Next and the index stays 0. The saved positions are set before Visualizza
    ''' loads the row, and the wait cursor covers that load.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If Not IsNt(DataGrid1.Rows.Count) Then
            On Error Resume Next
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index
            Me.Cursor = Cursors.AppStarting
            Visualizza()
            Me.Cursor = Cursors.Default
            Data.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same steps as the first grid, but for the second grid, its own PosStart2 and PosDgv2 fields,
    ''' and VisualizzaDebito; focus again returns to Data.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid2.DoubleClick
        If Not IsNt(DataGrid2.Rows.Count) Then
            On Error Resume Next
            PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
            PosDgv2 = 0
            PosDgv2 = DataGrid2.CurrentRow.Index
            Me.Cursor = Cursors.AppStarting
            VisualizzaDebito()
            Me.Cursor = Cursors.Default
            Data.Focus()
        End If
    End Sub

    Private Sub DataOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataOrigine.Enter
        With DataOrigine
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' After formatting, the report date is replaced by the origin date when it is empty or still
    ''' shows today. The date is then checked first against the fixed project id 10000001 and then
    ''' against C_progettoOrigine. A failure at either step shows a message and stops. The first
    ''' failure refocuses DataOrigine, the second DatareportOrigine.
    ''' </summary>
    Private Sub DataOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataOrigine.KeyPress
        Dim res As Boolean
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim dataTesto As String
        If KeyAscii = 13 Or KeyAscii = 9 Then
            dataTesto = DataOrigine.Text
            Formatta_data(dataTesto, res)
            If Not res Then
                With DataOrigine
                    .Select(0, Len(.Text))
                End With
                DataOrigine.Focus()
            Else
                DataOrigine.Text = dataTesto
                ' OrElse keeps CDate from running on the report date when IsNt is true.
                If IsNt(DatareportOrigine.Text) OrElse CDate(DatareportOrigine.Text) = Today Then
                    DatareportOrigine.Text = DataOrigine.Text
                End If
                If controllaDate(CDate(DataOrigine.Text), CDate(DataOrigine.Text), 10000001, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    DataOrigine.Focus()
                    Exit Sub
                End If
                If controllaDate(CDate(DataOrigine.Text), CDate(DataOrigine.Text), C_progettoOrigine, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    DatareportOrigine.Focus()
                    Exit Sub
                End If
                ' Validity is tested on the report date, not on the origin date, and a failure
                ' only warns before focus moves on.
                If DataValiditaProgetto(CDate(DatareportOrigine.Text), C_progettoOrigine) = False Then
                    MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                End If
                ' The checks above parse the formatted date; a failed validity check only warns.
                DatareportOrigine.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub DatareportOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DatareportOrigine.Enter
        With DatareportOrigine
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Checks the range from the origin date to the report date, first for project id 10000001 and
    ''' then for C_progettoOrigine. If the report date is empty or today, it is first reset to the
    ''' origin date, so the range collapses to a single day.
    ''' </summary>
    Private Sub DatareportOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DatareportOrigine.KeyPress
        Dim res As Boolean
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim dataTesto As String
        If KeyAscii = 13 Or KeyAscii = 9 Then
            dataTesto = DatareportOrigine.Text
            Formatta_data(dataTesto, res)
            If Not res Then
                With DatareportOrigine
                    .Select(0, Len(.Text))
                End With
                DatareportOrigine.Focus()
            Else
                DatareportOrigine.Text = dataTesto
                If IsNt(DatareportOrigine.Text) Or CDate(DatareportOrigine.Text) = Today Then
                    DatareportOrigine.Text = DataOrigine.Text
                End If
                If controllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), 10000001, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    DataOrigine.Focus()
                    Exit Sub
                End If
                If controllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettoOrigine, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    DataOrigine.Focus()
                    Exit Sub
                End If
                If controllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettoOrigine, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    DatareportOrigine.Focus()
                    Exit Sub
                End If
                If DataValiditaProgetto(CDate(DatareportOrigine.Text), C_progettoOrigine) = False Then
                    MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                End If
                ' Both focus calls can run; when both amount boxes are enabled, the later call
                ' wins and DareOrigine gets focus.
                If AvereOrigine.Enabled Then AvereOrigine.Focus()
                If DareOrigine.Enabled Then DareOrigine.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Shift = 0 means Shift is not held. Delete clears the selected reporting project to 0. F8
    ''' reloads the combo with open projects whose short title contains the typed text, and F9
    ''' reloads every project, closed ones included. Both then show the title of the project whose
    ''' id is C_ProgettoRendiconto.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then
            C_ProgettoRendiconto = 0
        End If
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The base query has no where clause at this point, so the filter is appended with
            ' where.
            If InStr(1, sql, "where") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            ' Controlla_Likestringa processes the typed text before it is placed between %
            ' wildcards, so any title containing it matches; chiuso being 0 or null counts as
            ' open.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "titolobreve", "id")
            ' If the title lookup raises an error, the combo keeps the text CaricaCB left and the
            ' selection still runs.
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
        If eventArgs.KeyCode = Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "titolobreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub


End Class
