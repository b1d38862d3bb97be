' A WinForms dialog lets the user pick a project from a combo box and choose one of two date
' options, then, after a Yes/No confirmation, runs Applica_NewTassiEuro and Applica_NewTassiReport
' for that project and closes. The selected project lives in Id_Progetto, which the combo events
' and Load keep in step with the combo text. The option buttons and the check box only set DataRep
' and DataFat, which are not passed to either call. Closing by any path ends in Back_Form through
' FormClosed.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class Cambi_applica
    Inherits System.Windows.Forms.Form

    '-----------------------------------------------------------------
    Private Sub DcProgettoL1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgettoL1.SelectionChangeCommitted

        ' SelectedValue can be Nothing after a commit, and exiting here keeps Id_Progetto from
        ' being overwritten with Nothing.
        If DcProgettoL1.SelectedValue Is Nothing Then Exit Sub
        Id_Progetto = DcProgettoL1.SelectedValue
        DcProgettoL1.Text = DcProgettoL1.GetItemText(DcProgettoL1.SelectedItem)
        Command1.Focus()

    End Sub

    Private Sub DcProgettoL1_Enter(eventSender As Object, eventArgs As EventArgs) Handles DcProgettoL1.Enter

        ' A value IsNt flags is replaced with 0 before the lookup, so CaricaValore always receives
        ' a number.
        If IsNt(Id_Progetto) Then Id_Progetto = 0
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

        With DcProgettoL1
            ' Selecting the whole text means the first typed key replaces the title instead of
            ' appending to it.
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DcProgettoL1_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL1.KeyPress
        ' Enter (13) and Tab (9) are swallowed so the combo does not act on them, and focus jumps
        ' straight to the apply button.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then 'INVIO O TAB
            e.Handled = True
            Command1.Focus()
        End If

    End Sub


    '-----------------------------------------------------------------------------
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' Every early exit below must put the cursor back to Default, since only the normal end
        ' does so otherwise.
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        If IsNt(Id_Progetto) Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        If MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If


        ' DataRep is rebuilt from Option51 at the moment of applying, so it is True only when the
        ' Report Date option is checked and False otherwise.
        DataRep = False
        If Option51.Checked = True Then DataRep = True


        ' ------------------------------------------------------------------------------------------
        Applica_NewTassiEuro(Id_Progetto, 0, 3, "", "", False, False, False)

        ' ------------------------------------------------------------------------------------------

        Applica_NewTassiReport(Id_Progetto, "", "", 3, "Euro", 1001)

        ' ------------------------------------------------------------------------------------------

        Me.Cursor = System.Windows.Forms.Cursors.Default
        MsgBox("Done !!!")
        ' Closing raises FormClosed, which calls Back_Form.
        Me.Close()

    End Sub


    '--------------------------------------------------------------------------
    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click

        ' The exit button clears DataFat and closes without applying anything.
        DataFat = False
        Me.Close()

    End Sub

    Private Sub Cambi_applica_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        TraduciFormCambi_applica() ' 23/06/2012 aggiunto traduzioni
        ' From here on, errors in Load are skipped, including any that CaricaDcProgettiL lets
        ' escape.
        On Error Resume Next
        ' Load starts with DataRep True, although Command1 recomputes it from Option51 before it
        ' is used.
        DataRep = True
        CaricaDcProgettiL()
        If Not IsNt(Id_Progetto) Then
            DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        End If

    End Sub


    '-----------------------------------
    Private Sub CaricaDcProgettiL()

        If IsNt(Id_Progetto) Then Id_Progetto = 0

        sql = "Select id,titolobreve from progetti order by titolobreve"
        ' The combo shows TitoloBreve and uses id as its value, listed in titolobreve order.
        CaricaCB(DcProgettoL1, sql, "TitoloBreve", "id")

        ' The handler comes after CaricaCB, so a binding error leaves this method, while a failing
        ' title lookup is skipped.
        On Error Resume Next
        ' OGNI VOLTA CHE CARICO LA COMBO, CARICO ANCHE IL VALORE CHE DEVE ESSERE VISUALIZZATO
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

    End Sub


    '---------------------------------------------------------
    Private Sub Cambi_applica_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed

        Back_Form()

    End Sub

    '-----------------------------------
    Private Sub Option50_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option50.CheckedChanged

        ' Only the control becoming checked acts; unchecking the other button re-raises its
        ' handler with Checked False, which is ignored, so the pair never loops.
        If eventSender.Checked Then

            If Option50.Checked = True Then
                DataRep = False
                Option51.Checked = False
            End If
        End If
    End Sub


    '-----------------------------------
    Private Sub Option51_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option51.CheckedChanged
        If eventSender.Checked Then

            ' Together with Option50's handler this keeps the two buttons mutually exclusive and
            ' DataRep matching the checked one.
            If Option51.Checked = True Then
                DataRep = True
                Option50.Checked = False
            End If
        End If
    End Sub

    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click

        ' E_UpdateDataFattura runs only when the click leaves the box checked, and DataFat then
        ' mirrors the box state.
        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then E_UpdateDataFattura()


        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            DataFat = True
        Else
            DataFat = False
        End If


    End Sub

    Private Sub TraduciFormCambi_applica()

        On Error Resume Next

        ' Any language code other than EN, ES, PO or FR, including an empty one, gets the Italian
        ' captions.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Project"
                Label23.Text = "Use Doc. Date"
                Label25.Text = "Conversion in € - Table Changes"
                Option50.Text = "Use Summary Date"
                Option51.Text = "Use Report Date"

            Case "ES"
                Label1.Text = "Proyecto"
                Label23.Text = "Utilice Documento Fecha"
                Label25.Text = "Conversión en € - Tabla Cambios"
                Option50.Text = "Uso Fecha Balance"
                Option51.Text = "Usar Fecha de informe"

            Case "PO"
                Label1.Text = "Projeto"
                Label23.Text = "Use Document Data"
                Label25.Text = "Conversão para € - Tabela Changes"
                Option50.Text = "Use Data Balanço"
                Option51.Text = "Use data relatório"

            Case "FR"
                Label1.Text = "Projet"
                Label23.Text = "Utilisez Document Date"
                Label25.Text = "Conversion en € - Changements tableau"
                Option50.Text = "Utiliser la date Bilan"
                Option51.Text = "Utilisation date de Rapport"

            Case Else ' in italiano
                Label1.Text = "Progetto"
                Label23.Text = "Usa Data Documento"
                Label25.Text = "Conversione in € - Tabella Cambi"
                Option50.Text = "Usa Data Bilancio"
                Option51.Text = "Usa Data Report"

        End Select


    End Sub

End Class
