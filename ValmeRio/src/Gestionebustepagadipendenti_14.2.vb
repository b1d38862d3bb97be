' Part of the payroll-slip entry form: it loads the IRPEF account lists, checks the slip date
' against the project, and drives keyboard entry through the amount fields. Each amount handler
' reacts to Enter by passing the text through the shared ImportoConVirgola and ControllaVirgola,
' formatting it to two decimals, recomputing a total and moving focus to the next field. This
' chains entry in the order AltreTrattenute, ArrPrecedente, ArrAttuale, Command2, and also
' AltriFondiDipendente, AltriFondiDatore, DCIrpef0. State passes between handlers through
' form-level variables such as Cd_conto, C_spese, C_ProgettoRendiconto and Errore_Dati.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class Gestionebustepagadipendenti_14
    Inherits System.Windows.Forms.Form

    Public WithEvents NrPr As System.Windows.Forms.TextBox
	Public WithEvents Label30 As System.Windows.Forms.Label
	Public WithEvents DescrBusta As System.Windows.Forms.TextBox
	Public WithEvents TotaleInps As System.Windows.Forms.TextBox
	Public WithEvents TotaleInail As System.Windows.Forms.TextBox
	Public WithEvents AlInail As System.Windows.Forms.TextBox
	Public WithEvents AlInps As System.Windows.Forms.TextBox
	Public WithEvents QuotaInps As System.Windows.Forms.TextBox
	Public WithEvents QuotaInail As System.Windows.Forms.TextBox
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label19 As System.Windows.Forms.Label

#Region "Caricamento_controlli"

    ''' <summary>
    ''' Builds one account query and binds the same list to all eight IRPEF combos, DCIrpef0 to
    ''' DCIrpef7. Any of those combos can therefore select any account on the list.
    ''' </summary>
    Private Sub CaricaContiIrpef()
        Dim AppoggioRs As New ADODB.Recordset

        ' Errors are ignored, so a failed load of one combo does not stop the remaining combos
        ' from loading.
        On Error Resume Next

        sql = "select idconto,nomeconto + ' ' + contoreport as nomeconto from conti "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (conti.idgruppi like 'D.XI.%'"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " conti.idmastro = 2)"
        ' SQL gives AND higher precedence than OR. Without extra brackets, the contoreport filter
        ' on the next line applies only to this EXISTS branch, which returns accounts already used
        ' in bustepagairpef.
        sql = sql & vbCrLf & " or exists ( select idconto from bustepagairpef where bustepagairpef.idconto = conti.idconto)"
        sql = sql & vbCrLf & " AND not conti.contoreport like '%.0' "
        sql = sql & vbCrLf & " order by nomeconto + ' ' + contoreport"

        CaricaCB(DCIrpef1, sql, "NomeConto", "idconto")
        CaricaCB(DCIrpef2, sql, "NomeConto", "idconto")
        CaricaCB(DCIrpef3, sql, "NomeConto", "idconto")
        CaricaCB(DCIrpef4, sql, "NomeConto", "idconto")
        CaricaCB(DCIrpef5, sql, "NomeConto", "idconto")
        CaricaCB(DCIrpef6, sql, "NomeConto", "idconto")
        CaricaCB(DCIrpef7, sql, "NomeConto", "idconto")
        CaricaCB(DCIrpef0, sql, "NomeConto", "idconto")

        Exit Sub
        Resume Next
    End Sub

    Private Sub CaricaContiRif()

        If IsNt(C_Contatto) Then
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Sets Errore_Dati for the caller, and both Databusta and DataReport must hold text that CDate
    ''' can parse. Only a failed ControllaDate check sets Errore_Dati to True and returns focus to
    ''' Databusta. A date outside the project's validity only shows a warning and leaves Errore_Dati
    ''' False.
    ''' </summary>
    Private Sub Controlla_data()
        Dim Risp As Boolean
        Errore_Dati = False
        Risp = Not ControllaDate(CDate(Databusta.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Id_SedeGlobale)

        If Risp Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Databusta.Focus()
            Errore_Dati = True
            Exit Sub
        End If
        Risp = DataValiditaProgetto(CDate(Databusta.Text), C_ProgettoRendiconto)

        If Not Risp Then
            MsgBox(S_NonElDate, MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub Acconti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Acconti.Enter

        ' Selecting all the text on entry means the first keystroke replaces the old amount
        ' instead of appending to it.
        With Acconti
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Recomputes TotaleAltriFondi as the rounded sum of the employee and employer shares, for
    ''' example 12,50 + 30,25 = 42,75. Empty or non-numeric inputs are first written back as zero,
    ''' so the implicit Text to Double conversions below cannot see a blank.
    ''' </summary>
    Private Sub Calcola_AltriFondi_Totale_1()
        If IsNt(TotaleAltriFondi.Text) Then
            TotaleAltriFondi.Text = "0,00"
        End If

        If IsNt(AltriFondiDipendente.Text) Then
            AltriFondiDipendente.Text = "0,00"
        End If

        If Not IsNumeric(AltriFondiDipendente.Text) Then
            AltriFondiDipendente.Text = 0
        End If

        If Not IsNumeric(AltriFondiDatore.Text) Then
            AltriFondiDatore.Text = 0
        End If

        Dim AccAux As Double
        Dim AccAux3, TrattAux As Double

        TrattAux = AltriFondiDipendente.Text
        AccAux3 = AltriFondiDatore.Text

        AccAux = Math.Round(TrattAux + AccAux3, 2)

        If Not IsNt(AccAux) And Not IsNt(TrattAux) Then
            TotaleAltriFondi.Text = FormatNumber(AccAux, 2)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds IrpefNetta as the sum of the eight amounts ImpIrpef0 to ImpIrpef7, writing any
    ''' blank box back as "0,00". The running total is formatted to two decimals after each addition
    ''' and parsed again by CDbl. For example, 100,00 + 25,50 gives 125,50 before the next box is
    ''' added.
    ''' </summary>
    Private Sub Calcola_irpef()

        ' Resets the total so that repeated calls do not accumulate on top of the previous result.
        IrpefNetta.Text = "0,00"

        If IsNt(ImpIrpef7.Text) Then
            ImpIrpef7.Text = "0,00"
        End If

        If IsNt(ImpIrpef6.Text) Then
            ImpIrpef6.Text = "0,00"
        End If

        If IsNt(ImpIrpef5.Text) Then
            ImpIrpef5.Text = "0,00"
        End If

        If IsNt(ImpIrpef4.Text) Then
            ImpIrpef4.Text = "0,00"
        End If

        If IsNt(ImpIrpef3.Text) Then
            ImpIrpef3.Text = "0,00"
        End If

        If IsNt(ImpIrpef2.Text) Then
            ImpIrpef2.Text = "0,00"
        End If

        If IsNt(ImpIrpef1.Text) Then
            ImpIrpef1.Text = "0,00"
        End If


        If IsNt(ImpIrpef0.Text) Then
            ImpIrpef0.Text = "0,00"
        End If

        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + (0 + CDbl(ImpIrpef0.Text)), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + (0 + CDbl(ImpIrpef1.Text)), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + (0 + CDbl(ImpIrpef2.Text)), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + (0 + CDbl(ImpIrpef3.Text)), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + (0 + CDbl(ImpIrpef4.Text)), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + (0 + CDbl(ImpIrpef5.Text)), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + (0 + CDbl(ImpIrpef6.Text)), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + (0 + CDbl(ImpIrpef7.Text)), 2)


    End Sub
    Private Sub AltreTrattenute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AltreTrattenute.Enter

        With AltreTrattenute
            .SelectionStart = 0
            .SelectionLength = Len(.Text)

        End With

    End Sub
    ''' <summary>
    ''' Accepts Enter or Tab, and replaces non-numeric text with 0,00. Totals are not recomputed
    ''' here; the next field, ArrPrecedente, calls Totale_busta when its own Enter is handled.
    ''' </summary>
    Private Sub AltreTrattenute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AltreTrattenute.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            eventArgs.Handled = True
            If IsNumeric(AltreTrattenute.Text) Then

                ' ImportoConVirgola is a form-level variable shared by every amount handler, so
                ' its value matters only between these three lines.
                ImportoConVirgola = AltreTrattenute.Text
                ControllaVirgola(ImportoConVirgola)
                AltreTrattenute.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                AltreTrattenute.Text = FormatNumber(0, 2)
            End If

            ArrPrecedente.Focus()
        End If
    End Sub
    Private Sub AltriFondiDatore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AltriFondiDatore.Enter

        With AltriFondiDatore
            .SelectionStart = 0
            .SelectionLength = Len(.Text)

        End With

    End Sub
    Private Sub AltriFondiDatore_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AltriFondiDatore.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Reacts to Enter only. Non-numeric text makes it return at once, leaving the text as
        ' typed and focus here, and the key is still swallowed.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If Not IsNumeric(AltriFondiDatore.Text) Then Exit Sub

            ImportoConVirgola = AltriFondiDatore.Text
            ControllaVirgola(ImportoConVirgola)
            AltriFondiDatore.Text = FormatNumber(ImportoConVirgola, 2)

            ' The total is recomputed from both shares after formatting, and focus then moves on
            ' to the first IRPEF account combo.
            Call Calcola_AltriFondi_Totale_1()
            DCIrpef0.Focus()
        End If

    End Sub
    Private Sub AltriFondiDipendente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AltriFondiDipendente.Enter

        With AltriFondiDipendente
            .SelectionStart = 0
            .SelectionLength = Len(.Text)

        End With

    End Sub
    ''' <summary>
    ''' On Enter, formats the employee share and derives the employer share as the total minus the
    ''' employee share. It then recomputes the slip and hands focus to AltriFondiDatore, where
    ''' pressing Enter reformats that value and recomputes the total.
    ''' </summary>
    Private Sub AltriFondiDipendente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AltriFondiDipendente.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(AltriFondiDipendente.Text) Then

                ImportoConVirgola = AltriFondiDipendente.Text
                ControllaVirgola(ImportoConVirgola)
                AltriFondiDipendente.Text = FormatNumber(ImportoConVirgola, 2)
            Else

                AltriFondiDipendente.Text = FormatNumber(0, 2)
            End If

            If IsNt(TotaleAltriFondi.Text) Then
                TotaleAltriFondi.Text = "0,00"
            End If

            If IsNt(AltriFondiDipendente.Text) Then
                AltriFondiDipendente.Text = "0,00"
            End If

            ' For example, a total of 100,00 and an employee share of 30,00 give 70. CStr writes
            ' this without two-decimal formatting until AltriFondiDatore handles Enter.
            AltriFondiDatore.Text = CStr(Math.Round(CDbl(TotaleAltriFondi.Text) + (0 - (0 + CDbl(AltriFondiDipendente.Text))), 2))

            Call Totale_busta()
            AltriFondiDatore.Focus()
        End If
    End Sub
    Private Sub ArrAttuale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ArrAttuale.Enter

        With ArrAttuale
            .SelectionStart = 0
            .SelectionLength = Len(.Text)

        End With

    End Sub
    ''' <summary>
    ''' Last field of the arrears chain. After recomputing the slip it enables Command2 and gives it
    ''' focus.
    ''' </summary>
    Private Sub ArrAttuale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ArrAttuale.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ArrAttuale.Text) Then

                ImportoConVirgola = ArrAttuale.Text
                ControllaVirgola(ImportoConVirgola)
                ArrAttuale.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ArrAttuale.Text = FormatNumber(0, 2)
            End If

            Call Totale_busta()
            Command2.Enabled = True
            Command2.Focus()
        End If

    End Sub
    Private Sub ArrPrecedente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ArrPrecedente.Enter

        With ArrPrecedente
            .SelectionStart = 0
            .SelectionLength = Len(.Text)

        End With

    End Sub
    ''' <summary>
    ''' Arrears from the previous period; on Enter it recomputes the slip and passes focus to the
    ''' current-period arrears.
    ''' </summary>
    Private Sub ArrPrecedente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ArrPrecedente.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ArrPrecedente.Text) Then

                ImportoConVirgola = ArrPrecedente.Text
                ControllaVirgola(ImportoConVirgola)
                ArrPrecedente.Text = FormatNumber(ImportoConVirgola, 2)

            Else
                ArrPrecedente.Text = FormatNumber(0, 2)
            End If
            Call Totale_busta()
            ArrAttuale.Focus()
        End If
    End Sub
    ''' <summary>
    ''' On Enter it recomputes the slip and moves to the slip date.
    ''' </summary>
    Private Sub Combo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Call Totale_busta()
            Databusta.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Defaults Cd_conto to 0 before use, reloads the account list, then shows the current
    ''' account's name and report code by looking it up in the conti table by idconto.
    ''' </summary>
    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter

        If IsNt(Cd_conto) Then
            Cd_conto = 0
        End If

        CaricaConti()
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)

        With DCBItem
            .SelectionStart = 0
            .SelectionLength = Len(DCBItem.Text)

        End With

    End Sub
    ''' <summary>
    ''' Ignores a commit with no value. Otherwise it stores the chosen id in Cd_conto and derives
    ''' the linked C_spese from it. It restores the standard window background, replacing the red
    ''' set by a failed project check, and opens Eurodepositi for input.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted


        If DCBItem.SelectedValue Is Nothing Then Exit Sub
        Cd_conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        DCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)

        C_spese = Conto_Collegato(Cd_conto)

        If Not IsNt(Cd_conto) Then
            Eurodepositi.Enabled = True
            Eurodepositi.ReadOnly = False
            Eurodepositi.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Tab runs a project-consistency check and moves to ImponibileInps only if it passes. Enter
    ''' re-derives C_spese from the current account and opens Eurodepositi.
    ''' </summary>
    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Msgvariazioni As Integer

        If KeyAscii = 9 Then
            e.Handled = True


            ' The check depends on which table holds the slip lines: bustedettaglio is checked
            ' against the saved slip Id_Busta, and any other table uses the temporary-lines check.
            If Tabella_Buste = "bustedettaglio" Then
                If Not Controlla_progetti_buste(Id_Busta, C_ProgettoRendiconto) Then

                    Msgvariazioni = MsgBox(S_WarnCambiaBLinesPerProg, MsgBoxStyle.OkOnly)

                    Call visualizza_errore()

                    ' From here to the Exit Sub, errors from the detail resize are ignored, so the
                    ' account combo is still marked red and refocused.
                    On Error Resume Next

                    Call Ridimensiona_dettaglio()

                    ' &HFF is pure red in OLE colour order. It flags the combo until a valid
                    ' selection restores the normal background.
                    DCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF)
                    DCBItem.Enabled = True
                    DCBItem.Focus()
                    Exit Sub
                End If
            Else

                If Not Controlla_progetti_busteTmp(C_ProgettoRendiconto) Then

                    Msgvariazioni = MsgBox(S_WarnCambiaBLinesPerProg, MsgBoxStyle.OkOnly)

                    Call visualizza_errore()

                    On Error Resume Next

                    Call Ridimensiona_dettaglio()

                    DCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF)
                    DCBItem.Enabled = True
                    DCBItem.Focus()
                    Exit Sub
                End If

            End If

            ImponibileInps.Focus()

        ElseIf KeyAscii = 13 Then


            e.Handled = True

            If Not IsNt(Cd_conto) Then
                C_spese = Conto_Collegato(Cd_conto)
                If Not IsNt(Cd_conto) Then

                    Eurodepositi.Enabled = True
                    Eurodepositi.ReadOnly = False
                    Eurodepositi.Focus()
                End If
            End If

        End If


    End Sub
    ''' <summary>
    ''' Both dates must be filled before a project can be picked, so focus is pushed back to the
    ''' first empty one. Otherwise it keeps the project id and title as they were on entry in
    ''' C_ProgettoRendicontoOld and TitoloOld.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter

        If IsNt(Databusta.Text) Then
            Databusta.Focus()
            Exit Sub
        End If

        If IsNt(DataReport.Text) Then
            DataReport.Focus()
            Exit Sub
        End If

        C_ProgettoRendicontoOld = C_ProgettoRendiconto
        TitoloOld = DcProgetto.Text

    End Sub
    ''' <summary>
    ''' Repeats the date guard on exit, then loads the currency only when a project is set.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave

        If IsNt(Databusta.Text) Then
            Databusta.Focus()
            Exit Sub
        End If

        If IsNt(DataReport.Text) Then
            DataReport.Focus()
            Exit Sub
        End If

        If Not IsNt(C_ProgettoRendiconto) Then
            Carica_Valuta()
        End If


    End Sub
    Private Sub DCIrpef0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCIrpef0.Enter
        With DCIrpef0
            .SelectionStart = 0
            .SelectionLength = Len(DCIrpef0.Text)
        End With
    End Sub
    ''' <summary>
    ''' Does nothing if no item is selected. Otherwise it keeps the account id in ArrContoIrpef0 and
    ''' saves IRPEF row 0 through SalvataggioIrpefTemp before moving to its amount box.
    ''' </summary>
    Private Sub DCIrpef0_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCIrpef0.SelectionChangeCommitted

        If Not DCIrpef0.SelectedValue Is Nothing Then
            ArrContoIrpef0 = DCIrpef0.SelectedValue
            DCIrpef0.Text = DCIrpef0.GetItemText(DCIrpef0.SelectedItem)

            SalvataggioIrpefTemp(0)
            ImpIrpef0.Focus()
        End If
    End Sub
End Class
