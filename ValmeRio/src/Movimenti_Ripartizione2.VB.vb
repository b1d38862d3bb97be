' Drives a form that shows expense-distribution entries in three grids: control, summary and
' detail. Ticking one of the three check boxes unticks the other two and shows only its own grid
' and button. The summary and detail grids take the same keys: F12 resets row heights, F3 shows
' help, Ctrl+A/B/E set Spuntati and reload, and Ctrl+Z/X/S write the Spunta flag of table
' partitadoppia row by row before reloading. Double-clicking a summary row loads its origin
' transaction and runs Button1_Click. Double-clicking a detail row passes its transaction to
' Correggi_Contabilità and hides the form if that succeeds.
Imports ADODB
Partial Friend Class Movimenti_Ripartizione2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the origin transaction number and origin branch id from the current summary row, puts
    ''' them into the filter controls and reruns the search for that transaction.
    ''' </summary>
    Private Sub DataGridRiassunto_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGridRiassunto.DoubleClick
        If IsNt(DataGridRiassunto.Rows.Count) Then Exit Sub
        ' From here on, any runtime error skips only the failing statement and execution carries
        ' on, so a missing CurrentRow or cell never raises out of the handler.
        On Error Resume Next
        PosStart1Riassunto = DataGridRiassunto.FirstDisplayedScrollingRowIndex
        PosDgv1Riassunto = DataGridRiassunto.CurrentRow.Index
        If IsNt(DataGridRiassunto.Rows.Count) = False Then
            ' Both cells must pass the IsNt test; if either fails, nothing is changed and no
            ' search runs.
            If IsNt(DataGridRiassunto.Rows(DataGridRiassunto.CurrentRow.Index).Cells("Numerotransazioneorigine").Value) = False And IsNt(DataGridRiassunto.Rows(DataGridRiassunto.CurrentRow.Index).Cells("idsedeorigine").Value) = False Then
                N_transizione = DataGridRiassunto.Rows(DataGridRiassunto.CurrentRow.Index).Cells("Numerotransazioneorigine").Value
                Sede_Passaggio = DataGridRiassunto.Rows(DataGridRiassunto.CurrentRow.Index).Cells("idsedeorigine").Value
                C_Sede = Sede_Passaggio
                ' The branch field shows the city read from elencosedi for this idsede, not the
                ' raw id.
                DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                Check3.CheckState = Windows.Forms.CheckState.Checked
                Numerotransazione.Text = N_transizione
                Check3.CheckState = Windows.Forms.CheckState.Checked
                Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
                ' Button1_Click is called directly with Me as sender, so the search reads the
                ' number, branch and check states set just above.
                Call Button1_Click(Me, eventArgs)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keyboard commands for the summary grid; the detail grid's KeyUp handler repeats this logic
    ''' but reloads through RidimensionaDett.
    ''' </summary>
    Private Sub DataGridRiassunto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridRiassunto.KeyUp
        On Error Resume Next
        If DataGridRiassunto Is Nothing Then Exit Sub
        ' The first visible row and the current row index are stored in shared fields before any
        ' key is acted on.
        PosStart1Riassunto = DataGridRiassunto.FirstDisplayedScrollingRowIndex
        PosDgv1Riassunto = DataGridRiassunto.CurrentRow.Index
        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGridRiassunto.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridRiassunto.Rows
                r.Height = 19
            Next
            Exit Sub
        End If
        If IsNt(eventArgs.KeyCode) Then Exit Sub
        On Error Resume Next
        If IsNt(DataGridRiassunto.Rows.Count) Then Exit Sub
        PosStart1Riassunto = DataGridRiassunto.FirstDisplayedScrollingRowIndex
        PosDgv1Riassunto = DataGridRiassunto.CurrentRow.Index
        ' And binds tighter than Or, so this reads (Ctrl And OemOpenBrackets) Or F3; F3 shows the
        ' help text with or without Ctrl.
        If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then
            MsgBox(S_Info_DblClick() & vbCrLf & S_InfoCtrlA_Checked() & vbCrLf & S_InfoCtrlB_UnChecked() & vbCrLf & S_InfoCtrlE_All() & vbCrLf & vbCrLf & S_InfoCtrlZ_FlagtAll() & vbCrLf & S_InfoCtrlX_UnFlagAll())
            Exit Sub

        End If
        ' Every shortcut below needs Ctrl held; any other key ends the handler here.
        If eventArgs.Control = False Then Exit Sub
        If eventArgs.Control And eventArgs.KeyCode = Keys.A Then
            Spuntati = True
            Call RidimensionaRiassunto()
            Exit Sub
        End If
        ' Ctrl+B and Ctrl+E both set Spuntati to False, so they reload the grid the same way.
        If eventArgs.Control And eventArgs.KeyCode = Keys.B Then
            Spuntati = False

            Call RidimensionaRiassunto()
            Exit Sub
        End If
        If eventArgs.Control And eventArgs.KeyCode = Keys.E Then
            Spuntati = False

            Call RidimensionaRiassunto()
            Exit Sub
        End If
        ' The bulk updates below run only when the grid passes the IsNt row-count test.
        If IsNt(DataGridRiassunto.Rows.Count) Then Exit Sub
        If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
            ' Nothing is written unless the user answers Yes.
            If MsgBox(S_Ask_FlagAll(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbNo Then Exit Sub
            On Error Resume Next
            C_rig = 0
            ' Rows.Count is read again on every pass. With errors resumed, a failing update skips
            ' to the next row instead of stopping the loop.
            Do Until C_rig = DataGridRiassunto.Rows.Count
                ' Appending "" turns a null id into an empty string, and Val turns that into 0.
                ' Val also stops at the first non-digit, so "12abc" becomes 12.
                sql = "update partitadoppia set Spunta=1 where  idtransazione=" & Val(DataGridRiassunto.Rows(C_rig).Cells("idtransazione").Value & "")
                C_rig = C_rig + 1
                EseguiSqlComm(sql)
            Loop
            Call RidimensionaRiassunto()
        End If
        ' Without an Exit Sub after Ctrl+Z, control reaches this check too, but the key code only
        ' matches here for Ctrl+X.
        If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
            If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbNo Then Exit Sub
            On Error Resume Next
            C_rig = 0
            Do Until C_rig = DataGridRiassunto.Rows.Count
                sql = "update partitadoppia set spunta=0 where  idtransazione=" & Val(DataGridRiassunto.Rows(C_rig).Cells("idtransazione").Value & "")
                EseguiSqlComm(sql)
                C_rig = C_rig + 1
            Loop
            Call RidimensionaRiassunto()
        End If
        If eventArgs.Control And eventArgs.KeyCode = Keys.S Then
            On Error Resume Next
            ' Ctrl+S flips the flag of the current row only: a Spunta cell failing the IsNt test
            ' becomes 1, any other value becomes 0.
            C_rig = DataGridRiassunto.CurrentRow.Index
            If IsNt(DataGridRiassunto.Rows(C_rig).Cells("Spunta").Value) Then
                sql = "update partitadoppia set Spunta=1 where  idtransazione=" & Val(DataGridRiassunto.Rows(C_rig).Cells("idtransazione").Value & "")
            Else
                sql = "update partitadoppia set spunta=0 where  idtransazione=" & Val(DataGridRiassunto.Rows(C_rig).Cells("idtransazione").Value & "")
            End If
            ' This single update goes straight through the connection's Execute rather than
            ' EseguiSqlComm.
            cn.Execute(sql)
            On Error Resume Next
            Call RidimensionaRiassunto()
        End If

    End Sub

    ''' <summary>
    ''' Sends the current detail row's transaction to Correggi_Contabilità. When that succeeds, the
    ''' form resets its filters to the control view and hides itself.
    ''' </summary>
    Private Sub DataGridDett_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGridDett.DoubleClick
        If IsNt(DataGridDett.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart1Dett = DataGridDett.FirstDisplayedScrollingRowIndex
        PosDgv1Dett = DataGridDett.CurrentRow.Index
        If IsNt(DataGridDett.Rows.Count) = False Then

            N_transizione = DataGridDett.Rows(DataGridDett.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGridDett.Rows(DataGridDett.CurrentRow.Index).Cells("idsede").Value
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ' Errore is cleared before the call, so a True value read afterwards comes from
            ' Correggi_Contabilità and not from an earlier run.
            Errore = False
            Call Correggi_Contabilità()

            ' The cursor is restored before the error check, so it goes back to normal on both
            ' outcomes.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            ' If an error was flagged, the form stays visible with its filters unchanged.
            If Errore = True Then Exit Sub
            ' Ripeti is set True only on this success path, just before the form hides.
            Ripeti = True
            Check1.CheckState = Windows.Forms.CheckState.Checked
            Check2.CheckState = Windows.Forms.CheckState.Unchecked
            Check3.CheckState = Windows.Forms.CheckState.Unchecked
            ' The transaction number and branch filters are cleared so that the next use of the
            ' form starts without them.
            Numerotransazione.Text = ""
            C_Sede = 0
            Me.Hide()
        End If
    End Sub
    Private Sub DataGridDett_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridDett.KeyUp
        On Error Resume Next
        If DataGridDett Is Nothing Then Exit Sub
        PosStart1Dett = DataGridDett.FirstDisplayedScrollingRowIndex
        PosDgv1Dett = DataGridDett.CurrentRow.Index
        If eventArgs.KeyCode = Keys.F12 Then
            DataGridDett.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridDett.Rows
                r.Height = 19
            Next
            Exit Sub
        End If
        If IsNt(eventArgs.KeyCode) Then Exit Sub
        On Error Resume Next
        If IsNt(DataGridDett.Rows.Count) Then Exit Sub
        PosStart1Dett = DataGridDett.FirstDisplayedScrollingRowIndex
        PosDgv1Dett = DataGridDett.CurrentRow.Index
        On Error Resume Next
        ' Same precedence as the summary grid: F3 alone also shows the help.
        If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then
            MsgBox(S_Info_DblClick() & vbCrLf & S_InfoCtrlA_Checked() & vbCrLf & S_InfoCtrlB_UnChecked() & vbCrLf & S_InfoCtrlE_All() & vbCrLf & vbCrLf & S_InfoCtrlZ_FlagtAll() & vbCrLf & S_InfoCtrlX_UnFlagAll())
            Exit Sub

        End If
        If eventArgs.Control = False Then Exit Sub
        If eventArgs.Control And eventArgs.KeyCode = Keys.A Then
            Spuntati = True
            Call RidimensionaDett()
            Exit Sub
        End If
        If eventArgs.Control And eventArgs.KeyCode = Keys.B Then
            Spuntati = False

            Call RidimensionaDett()
            Exit Sub
        End If
        If eventArgs.Control And eventArgs.KeyCode = Keys.E Then
            Spuntati = False

            Call RidimensionaDett()
            Exit Sub
        End If
        ' The bulk flag updates need the grid to pass the IsNt row-count test; the confirmation
        ' boxes come first.
        If IsNt(DataGridDett.Rows.Count) Then Exit Sub
        If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
            If MsgBox(S_Ask_FlagAll(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbNo Then Exit Sub
            On Error Resume Next
            C_rig = 0
            Do Until C_rig = DataGridDett.Rows.Count
                ' Each row's idtransazione goes through Val, so an empty cell writes against id 0.
                sql = "update partitadoppia set Spunta=1 where  idtransazione=" & Val(DataGridDett.Rows(C_rig).Cells("idtransazione").Value & "")
                EseguiSqlComm(sql)
                C_rig = C_rig + 1
            Loop
            On Error Resume Next
            Call RidimensionaDett()
        End If
        If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
            If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbNo Then Exit Sub
            On Error Resume Next
            C_rig = 0
            Do Until C_rig = DataGridDett.Rows.Count
                sql = "update partitadoppia set spunta=0 where  idtransazione=" & Val(DataGridDett.Rows(C_rig).Cells("idtransazione").Value & "")
                EseguiSqlComm(sql)
                C_rig = C_rig + 1
            Loop
            On Error Resume Next
            Call RidimensionaDett()
        End If
        ' No error trap is set in this branch, but the On Error Resume Next set earlier in the
        ' handler still applies.
        If eventArgs.Control And eventArgs.KeyCode = Keys.S Then
            C_rig = DataGridDett.CurrentRow.Index
            ' Toggles the current row as in the summary grid: a Spunta cell failing IsNt becomes
            ' 1, otherwise 0.
            If IsNt(DataGridDett.Rows(C_rig).Cells("Spunta").Value) Then
                sql = "update partitadoppia set Spunta=1 where  idtransazione=" & Val(DataGridDett.Rows(C_rig).Cells("idtransazione").Value & "")
            Else
                sql = "update partitadoppia set spunta=0 where  idtransazione=" & Val(DataGridDett.Rows(C_rig).Cells("idtransazione").Value & "")
            End If
            cn.Execute(sql)
            On Error Resume Next
            Call RidimensionaDett()
        End If

    End Sub
    ''' <summary>
    ''' Acts only when the click leaves Check1 ticked; unticking it by click changes no visibility,
    ''' so the current grid stays on screen.
    ''' </summary>
    Private Sub Check1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.Click
        If Check1.CheckState = Windows.Forms.CheckState.Checked Then
            Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
            ' The control grid and Command1 are shown, and the summary and detail grids and their
            ' buttons are hidden, before the grid is reloaded.
            DataGridContollo.Visible = True
            Command1.Visible = True
            DataGridDett.Visible = False
            Button2.Visible = False
            DataGridRiassunto.Visible = False
            Button3.Visible = False
            Call RidimensionaControllo()
        End If
    End Sub
    ''' <summary>
    ''' Summary view: when ticked, unticks the other two boxes, shows DataGridRiassunto with Button2
    ''' and reloads it; unticking does nothing.
    ''' </summary>
    Private Sub Check2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check2.Click
        If Check2.CheckState = Windows.Forms.CheckState.Checked Then
            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
            DataGridContollo.Visible = False
            Command1.Visible = False
            DataGridDett.Visible = False
            Button2.Visible = True
            DataGridRiassunto.Visible = True
            Button3.Visible = False
            Call RidimensionaRiassunto()
        End If
    End Sub
    ''' <summary>
    ''' Detail view: when ticked, unticks the other two boxes, shows DataGridDett with Button3 and
    ''' reloads it; unticking does nothing.
    ''' </summary>
    Private Sub Check3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check3.Click
        If Check3.CheckState = Windows.Forms.CheckState.Checked Then
            Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
            DataGridContollo.Visible = False
            Command1.Visible = False
            DataGridDett.Visible = True
            Button2.Visible = False
            DataGridRiassunto.Visible = False
            Button3.Visible = True
            Call RidimensionaDett()
        End If
    End Sub

    ''' <summary>
    ''' Sets the label captions from Id_LinguaClient, using the codes as they stand.
    ''' </summary>
    Private Sub TraduciFormMovimenti_Ripartizione2()
        ' With errors resumed, a caption that cannot be set does not stop the rest from being
        ' applied.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label14.Text = "Check"
                Label19.Text = "Summary"
                Label2.Text = "Date"
                Label21.Text = "Expenditures Diversion to Projects - Summary"
                Label23.Text = "Detail"
                Label3.Text = "Registration"
                Label4.Text = "Branch"
                Label5.Text = "Balances"
                Label6.Text = "Currency"
                Label9.Text = "Project"



            Case "ES"
                Label14.Text = "Comprobar"
                Label19.Text = "Resumen"
                Label2.Text = "Fecha"
                Label21.Text = "Asignar gastos - Resumen"
                Label23.Text = "Detalle"
                Label3.Text = "Registro"
                Label4.Text = "Rama"
                Label5.Text = "Saldos"
                Label6.Text = "Moneda"
                Label9.Text = "Proyecto"


            Case "PO"
                Label14.Text = "Controle"
                Label19.Text = "Resumo"
                Label2.Text = "Data"
                Label21.Text = "Despesas com distribuição - Resumo"
                Label23.Text = "Detalhe"
                Label3.Text = "Inscrição"
                Label4.Text = "Filial"
                Label5.Text = "Saldos"
                Label6.Text = "Moeda"
                Label9.Text = "Projeto"

            Case "FR"
                Label14.Text = "Contrôle"
                Label19.Text = "Résumé"
                Label2.Text = "Date"
                Label21.Text = "Frais de distribution - Sommaire"
                Label23.Text = "Détail"
                Label3.Text = "Enregistrement"
                Label4.Text = "Branche"
                Label5.Text = "Soldes"
                Label6.Text = "Devise"
                Label9.Text = "Projet"


            ' Any code other than EN, ES, PO or FR, including an empty one, gets the Italian
            ' captions.
            Case Else
                Label14.Text = "Controllo"
                Label19.Text = "Riassunto"
                Label2.Text = "Data"
                Label21.Text = "Ripartizione spese - Riepilogo"
                Label23.Text = "Dettaglio"
                Label3.Text = "Registrazione"
                Label4.Text = "Sede"
                Label5.Text = "Saldi"
                Label6.Text = "Valuta"
                Label9.Text = "Progetto"

        End Select
    End Sub

End Class
