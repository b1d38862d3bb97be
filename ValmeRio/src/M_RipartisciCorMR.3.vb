' Drives field-by-field data entry on a form that splits an amount onto a project. The user moves
' through the project, administrative site, item, contact/badge, transaction and report dates,
' description, percentage and amount. Enter (and Tab on most fields) checks each value and moves
' focus to the next field. Confirming the amount saves the row, recalculates the balance and
' resets the form for the next row. A separate origin-date pair ends in SalvataggioStorno, and
' double-clicking a grid row reloads it for editing. The handlers share state through the C_
' fields, N_Badge and ImportoConVirgola, so the order of focus matters: the site needs a project
' first, and the amount needs both dates to be valid.
Option Strict Off
Option Explicit On
Partial Friend Class M_RipartisciCorMR
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set on grid double-click to the index of the current row; it stays 0 if reading CurrentRow
	''' fails under On Error Resume Next.
	''' </summary>
	Dim PosDgv1 As Integer
	''' <summary>
	''' Set on grid double-click to the index of the first visible row.
	''' </summary>
	Dim PosStart1 As Integer
	''' <summary>
	''' Work buffer for ControllaVirgola, shared by the amount and percentage handlers; it is
	''' overwritten on every confirm.
	''' </summary>
	Dim ImportoConVirgola As String
    ''' <summary>
    ''' Tested with F_UsaBadge to decide whether the contact/badge field is used at all.
    ''' </summary>
    Dim C_Conto As Double
    ''' <summary>
    ''' Contact id, set from the contact combo or looked up by badge; it is reset to 0 when the
    ''' account does not use badges.
    ''' </summary>
    Dim C_Contatto As Double
    ''' <summary>
    ''' Project id that the dates and amounts are checked against; IsNt on it blocks the site step,
    ''' and Delete in the project combo resets it to 0.
    ''' </summary>
    Dim C_ProgettoRendiconto As Double

    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents Importo As System.Windows.Forms.TextBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DcBItem As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Stores the selected site id and rewrites the visible text so it matches the committed item;
    ''' focus moves on to the item combo only once a site is set.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub

        C_SedeAmm = ComboSedeAmm.SelectedValue

        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If Not IsNt(C_SedeAmm) Then DcBItem.Focus()
    End Sub




    ''' <summary>
    ''' Without a project the user is sent back to the project combo. An empty site is filled from
    ''' C_SedeC, and its displayed "città" is read from elencosedi by id.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNt(C_ProgettoRendiconto) Then
            ' se non ho il progetto è inutile ripartire la ripartita
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
            ' se sono vuote prendo quella della variabile sede
            C_SedeAmm = C_SedeC
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        ' Selecting all the text lets typing replace the value instead of appending to it.
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))

    End Sub

    ''' <summary>
    ''' Handled = True stops Enter/Tab from being processed as normal input. Focus only advances
    ''' once a site id exists, so an unset site keeps the user here.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13, 9 'tasto invio, tab

                e.Handled = True

                If Not IsNt(C_SedeAmm) Then DcBItem.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' An empty transaction date is defaulted to the origin date.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        If IsNt(Data.Text) Then
            Data.Text = DataOrigine.Text
        End If
        With Data
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Formatta_data rewrites bufferData by reference and reports success in Conferma. The text is
    ''' written back only on success. ControllaDate then receives the same date as both bounds,
    ''' together with the project and Sede_PassaggioRipartita.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Conferma As Boolean
        Select Case KeyAscii
            Case 13, 9 'tasto invio, tab

                eventArgs.Handled = True

                Dim bufferData As String
                bufferData = Data.Text
                Formatta_data(bufferData, Conferma)
                If Conferma = False Then
                    With Data
                        .Select(0, Len(.Text))
                    End With
                    Data.Focus()
                    Exit Sub
                End If
                Data.Text = bufferData
                If Not ControllaDate(Data.Text, Data.Text, C_ProgettoRendiconto, Sede_PassaggioRipartita) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data.Focus()
                    Exit Sub
                End If
                Data_report.Focus()

        End Select

    End Sub

    ''' <summary>
    ''' Blocks entry to the report date until the transaction date parses, and defaults an empty
    ''' report date to the transaction date.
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

    ''' <summary>
    ''' Same format-then-check flow as the transaction date, with the transaction date as the first
    ''' bound. The report date must also pass DataValiditaProgetto for the current project before
    ''' the description field is reached.
    ''' </summary>
    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Conferma As Boolean
        Dim bufferData As String
        If KeyAscii = 13 Or KeyAscii = 9 Then 'tasto invio e tabulazione

            eventArgs.Handled = True

            bufferData = Data_report.Text
            Formatta_data(bufferData, Conferma)
            If Conferma = False Then
                With Data_report
                    .Select(0, Len(.Text))
                End With
                Data_report.Focus()
                Exit Sub
            End If
            Data_report.Text = bufferData
            If Not ControllaDate(Data.Text, Data_report.Text, C_ProgettoRendiconto, Sede_PassaggioRipartita) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Data_report.Focus()
                Exit Sub
            End If
            If Not ControllaDate(Data.Text, Data_report.Text, C_ProgettoRendiconto, Sede_PassaggioRipartita) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Data_report.Focus()
                Exit Sub
            End If
            
            If Not DataValiditaProgetto(CDate(Data_report.Text), C_ProgettoRendiconto) Then
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                Data_report.Focus()
                Exit Sub

            End If

            Text1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' With On Error Resume Next, a failing F_Badge call leaves N_Badge unchanged and execution
    ''' continues. For accounts that do not use badges, the contact, its text and the badge are all
    ''' cleared, so no contact is kept.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted

        If DataCombo2.SelectedValue Is Nothing Then Exit Sub

        C_Contatto = DataCombo2.SelectedValue

        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        On Error Resume Next
        If F_UsaBadge(C_Conto) Then
            N_Badge = F_Badge(C_Contatto)
        End If

        If Not F_UsaBadge(C_Conto) Then
            C_Contatto = 0
            DataCombo2.Text = ""
            N_Badge = ""
        End If

        Data.Focus()


    End Sub


    ''' <summary>
    ''' With no account the combo keeps focus without selecting its text. An account that does not
    ''' use badges skips straight to the date.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If IsNt(C_Conto) Then

            Exit Sub
        End If
        ' prendo contatto
        If Not IsNt(C_Conto) Then
            If Not (F_UsaBadge(C_Conto)) Then Data.Focus() : Exit Sub
        End If
        With DataCombo2
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Only Enter is handled here, not Tab. If a badge account already has a contact, its badge is
    ''' refreshed. In every other case with an account (including non-badge accounts), the contact
    ''' id is looked up from N_Badge through CaricaLikeValore.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            e.Handled = True
            On Error Resume Next

            If Not IsNt(C_Conto) Then
                If F_UsaBadge(C_Conto) And Not IsNt(C_Contatto) Then
                    N_Badge = F_Badge(C_Contatto)
                Else
                    C_Contatto = CaricaLikeValore("Contatti", "idcontatto", "badge", N_Badge)
                    Data.Focus() : Exit Sub
                End If
            End If
            Data.Focus()

        End If
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub


        If eventArgs.KeyCode = Keys.F12 Then
            ' The F12 height applies to the rows shown and to rows created after this.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub

    ''' <summary>
    ''' Records the scroll and row positions, then refuses rows dated before F_DataEsercizio() and
    ''' rows for which F_RegDef returns true. Otherwise it loads the row through Visualizza,
    ''' followed by VisualizzaOrigine.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If Not IsNt(DataGrid1.Rows.Count) Then

            Ripeti = False


            On Error Resume Next

            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index


            If CDate(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value) < F_DataEsercizio() Then
                MsgBox(S_WrongDate)
                Exit Sub
            End If

            If F_RegDef(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value, DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value) Then
                MsgBox(S_WrongDate)
                Exit Sub
            End If
            Visualizza()
            VisualizzaOrigine()
            Cursor = Cursors.Default
            Ripeti = False

        End If
    End Sub

    Private Sub DataOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataOrigine.Enter
        With DataOrigine
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' The origin date is only formatted here; the checks against the origin project happen when
    ''' the report-origin field is entered.
    ''' </summary>
    Private Sub DataOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataOrigine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Conferma As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then 'tasto invio e tabulazione 

            eventArgs.Handled = True

            Dim bufferData As String
            bufferData = DataOrigine.Text
            Formatta_data(bufferData, Conferma)
            If Conferma = False Then
                With DataOrigine
                    .Select(0, Len(.Text))
                End With
                DataOrigine.Focus()
                Exit Sub
            End If
            DataOrigine.Text = bufferData
            DatareportOrigine.Focus()
        End If
    End Sub

    ''' <summary>
    ''' A report-origin date that is empty or equal to today is treated as not entered and replaced
    ''' with the origin date. Both are then checked against C_progettorendicontoOrigine.
    ''' </summary>
    Private Sub DatareportOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DatareportOrigine.Enter
        If Not IsDate(DataOrigine.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataOrigine.Focus()
            Exit Sub
        End If
        If IsNt(DatareportOrigine.Text) OrElse CDate(DatareportOrigine.Text) = Today Then
            DatareportOrigine.Text = DataOrigine.Text
        End If
        If Not ControllaDate(DataOrigine.Text, DatareportOrigine.Text, C_progettorendicontoOrigine, Sede_PassaggioRipartita) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataOrigine.Focus()
            Exit Sub
        End If
        If Not ControllaDate(DataOrigine.Text, DatareportOrigine.Text, C_progettorendicontoOrigine, Sede_PassaggioRipartita) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DatareportOrigine.Focus()
            Exit Sub
        End If


        ' A date outside the project's validity only shows a warning; focus stays here and entry
        ' continues.
        If Not DataValiditaProgetto(CDate(DatareportOrigine.Text), C_progettorendicontoOrigine) Then
            MsgBox(S_NonElDate, MsgBoxStyle.Critical)

        End If
        With DatareportOrigine
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' After formatting, SalvataggioStorno runs directly, relying on the checks already made when
    ''' this field was entered.
    ''' </summary>
    Private Sub DatareportOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DatareportOrigine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Conferma As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then 'tasto invio e tabulazione 

            eventArgs.Handled = True

            Dim bufferData As String
            bufferData = DatareportOrigine.Text
            Formatta_data(bufferData, Conferma)
            If Conferma = False Then
                With DatareportOrigine
                    .Select(0, Len(.Text))
                End With
                DatareportOrigine.Focus()
                Exit Sub
            End If
            DatareportOrigine.Text = bufferData
            SalvataggioStorno()
        End If
    End Sub

    ''' <summary>
    ''' Shift = 0 holds when Shift is not pressed. Delete resets only the project id and leaves the
    ''' text as it is.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp

        If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then

            C_ProgettoRendiconto = 0
        End If
        ' The base query never contains "where", so the jump always appends " where ". With "casa"
        ' typed, the query ends in: where titolobreve like '%casa%' and (chiuso=0 or chiuso is
        ' null) order by titolobreve. The typed text goes through Controlla_Likestringa first.
        ' After reload, the text is set back to the current project's title.
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql &= vbCrLf & " where "
                GoTo CaricaComboCL
            End If
            sql &= vbCrLf & " and "
CaricaComboCL:
            sql &= vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "

            sql &= vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaCB(DcProgetto, sql, "titolobreve", "id")

            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If
        ' F9 lists every project without the text or chiuso filters, still sorted by title.
        If eventArgs.KeyCode = Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            sql &= vbCrLf & "    order by titolobreve"

            CaricaCB(DcProgetto, sql, "titolobreve", "id")

            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If


    End Sub

    ''' <summary>
    ''' The amount cannot be edited until both dates parse; focus returns to the first one that
    ''' fails.
    ''' </summary>
    Private Sub Importo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importo.Enter
        If Not IsDate(Data.Text) Then Data.Focus() : Exit Sub
        If Not IsDate(Data_report.Text) Then Data_report.Focus() : Exit Sub
        With Importo
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' A valid amount is normalised by ControllaVirgola and shown with two decimals. Errore is
    ''' reset before Salvataggio so that only this save can stop the flow; on error the fields stay
    ''' as they are for correction. Otherwise the balance is recalculated, the form is cleared and
    ''' resized, and focus returns to the project combo for the next row. Non-numeric input becomes
    ''' 0.00 and focus stays on the field.
    ''' </summary>
    Private Sub Importo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Select Case KeyAscii
            Case 13, 9 'tasto invio e tabulazione 
                eventArgs.Handled = True

                If IsNumeric(Importo.Text) And Not IsNt(Importo.Text) Then
                    ImportoConVirgola = Importo.Text
                    ControllaVirgola(ImportoConVirgola)
                    Importo.Text = FormatNumber(ImportoConVirgola, 2)
                    DcBItem.Focus()
                    Close_rrcd()
                    Errore = False
                    Salvataggio()
                    If Errore Then Exit Sub
                    Calcola_balance()
                    Azzera()


                    Prepara_inserimento()
                    On Error Resume Next
                    On Error Resume Next
                    Ridimensiona()
                    Azzera()


                    Prepara_inserimento()
                    DcProgetto.Focus()

                Else
                    Importo.Text = FormatNumber(0, 2)
                End If

        End Select
    End Sub

    ''' <summary>
    ''' The three option buttons are kept mutually exclusive in code, and each selection reloads the
    ''' item combo through CaricaDcBItem.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBItem()
        End If
    End Sub

    ''' <summary>
    ''' Hooked to Click rather than CheckedChanged; it reloads the items when the button is checked
    ''' after the click.
    ''' </summary>
    Private Sub Option11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.Click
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

    Private Sub Perc_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Perc.Enter
        With Perc
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' The percentage is shown with ten decimals, and the amount is TotaleOriginale × Perc / 100
    ''' rounded by Math.Round on Decimal (half to even). For example, 10.25 at 50 gives 5.125, which
    ''' becomes 5.12. Empty or non-numeric input leaves the amount unchanged, and focus still moves
    ''' to it.
    ''' </summary>
    Private Sub Perc_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Perc.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Select Case KeyAscii
            Case 13
                eventArgs.Handled = True
                If Not IsNt(Perc.Text) Then
                    If IsNumeric(Perc.Text) Then
                        ImportoConVirgola = Perc.Text
                        ControllaVirgola(ImportoConVirgola)
                        Perc.Text = FormatNumber(ImportoConVirgola, 10)

                        Importo.Text = Math.Round(CDec(TotaleOriginale.Text) * CDec(Perc.Text) / 100, 2)
                    End If
                End If

                Importo.Focus()
        End Select


    End Sub

    ''' <summary>
    ''' An empty description is prefilled with a default text, selected so it can be typed over.
    ''' </summary>
    Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
        With Text1
            If IsNt(Text1.Text) Then Text1.Text = "Ripartizione a progetto"
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Only Enter advances to the percentage; Tab is left to normal handling.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Perc.Focus()
        End If
    End Sub
End Class
