' Loads a filtered list of accounts into DCBItem and drives keyboard entry of an amount through
' account, accountE and Command1. CaricaDcBitem builds one of four SQL queries, chosen by the
' Option10/11/12 buttons, and hands it to CaricaCB. Pressing Enter or Tab in account enables
' accountE and moves focus there. accountE is filled from account through F_CambioInforEuro, using
' the date in Data_report and the text of DataCombo4. Accepting accountE enables and focuses
' Command1. Description_Enter sends focus back to DCBItem or DataCombo2 while C_Conto, N_Badge or
' C_Contatto is still missing, and DataCombo2 sets C_Contatto and reopens Description.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class S_Partitadoppia_A
    Inherits System.Windows.Forms.Form

    Public WithEvents BadgeAddebitato As System.Windows.Forms.TextBox
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents NrPr As System.Windows.Forms.TextBox
    Public WithEvents Label11 As System.Windows.Forms.Label

	Public WithEvents accountE As System.Windows.Forms.TextBox
	Public WithEvents account As System.Windows.Forms.TextBox
	Public WithEvents DataCombo4 As system.windows.forms.ComboBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	
    ''' <summary>
    ''' Every branch keeps only rows whose ContoReport does not end in ".0" and leaves out the
    ''' special accounts returned by the F_ functions. The branches differ in which projects they
    ''' include and in whether the label shows the name or the code first.
    ''' </summary>
    Private Sub CaricaDcBitem()

        ' Option12 covers project 10000001 plus C_progetto_2, labelled name-first, e.g.
        ' C_progetto_2 = 57 gives "(idprogetto = 10000001) or (idprogetto = 57)".
        If Option12.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            ' The OR clause is appended only when IsNt reports a value for C_progetto_2; otherwise
            ' the fixed id 10000001 is the whole project filter.
            If IsNt(C_progetto_2) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_2 & ") "
            End If


            sql = sql & vbCrLf & " )"
            ' LIKE '%.0' matches a ContoReport ending in ".0", so "4.0" is dropped while "4.1" and
            ' "4.10" stay.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("
            ' The first three ids are always written into the NOT group; each later id is added
            ' with its own leading OR only when IsNt reports a value, so skipped ones leave the
            ' list well formed.
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If IsNt(Id_ContoIntroiti) = False Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If IsNt(F_DareIntroitiDonor) = False Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If IsNt(F_AvereIntroitiDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If IsNt(F_AvereIntroitiLocoDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If IsNt(F_ContoTransfersDaLoco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco
            If IsNt(F_ContoInviiDaloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco
            If IsNt(F_ContoInviiTraloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco

            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option10.Checked = True Then
            ' Option10 limits the list to a single project, C_progetto_2 or 10000001 when it is
            ' empty, and puts ContoReport first so the list sorts by code.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_2) = True Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & vbCrLf & C_progetto_2
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If IsNt(Id_ContoIntroiti) = False Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If IsNt(F_DareIntroitiDonor) = False Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If IsNt(F_AvereIntroitiDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If IsNt(F_AvereIntroitiLocoDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If IsNt(F_ContoTransfersDaLoco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco
            If IsNt(F_ContoInviiDaloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco
            If IsNt(F_ContoInviiTraloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco

            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option11.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_2) = True Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & vbCrLf & C_progetto_2
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If IsNt(Id_ContoIntroiti) = False Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If IsNt(F_DareIntroitiDonor) = False Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If IsNt(F_AvereIntroitiDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If IsNt(F_AvereIntroitiLocoDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If IsNt(F_ContoTransfersDaLoco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco
            If IsNt(F_ContoInviiDaloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco
            If IsNt(F_ContoInviiTraloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco

            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            ' With no option button checked, the query is the same as the Option12 one.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If IsNt(C_progetto_2) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_2 & ") "
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"

            sql = sql & vbCrLf & " and NOT("
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If IsNt(Id_ContoIntroiti) = False Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If IsNt(F_DareIntroitiDonor) = False Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If IsNt(F_AvereIntroitiDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If IsNt(F_AvereIntroitiLocoDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If IsNt(F_ContoTransfersDaLoco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco
            If IsNt(F_ContoInviiDaloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco
            If IsNt(F_ContoInviiTraloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If

        ' The alias NomeConto in every query matches the display member given here, and idconto is
        ' the value member.
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")

        On Error Resume Next
        ' The lookup uses the same "nomeconto + ' ' + contoreport" text as the name-first labels;
        ' any error here is ignored because of the On Error Resume Next above.
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

    End Sub
	
    ''' <summary>
    ''' An empty amount becomes "0.00", and the whole text is selected so the first keystroke
    ''' replaces it.
    ''' </summary>
    Private Sub Account_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles account.Enter
        On Error Resume Next
        With account
            If IsNt(account.Text) = True Then account.Text = "0.00"
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub Account_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles account.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter (13) or Tab (9) with numeric text moves on; e.g. "1234.5" becomes "1,234.50"
        ' in an en-US locale, and only then accountE is enabled and focused. Non-numeric text
        ' leaves focus where it is.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(account.Text) Then
                ControllaVirgola(account.Text)
                account.Text = FormatNumber(account.Text, 2)
                accountE.Enabled = True
                accountE.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking always recomputes accountE from account, overwriting a value typed by hand.
    ''' </summary>
    Private Sub AccountE_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles accountE.DoubleClick
        On Error Resume Next
        If IsNt(account.Text) = False And IsNt(C_Valuta) = False Then
            ' With Option Strict Off, account.Text + 0 converts the text to a number before the
            ' conversion call; a bad date in Data_report raises an error that is skipped.
            accountE.Text = FormatNumber(F_CambioInforEuro(account.Text + 0, CDate(Data_report.Text), DataCombo4.Text), 2)
        End If
    End Sub
    Private Sub AccountE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles accountE.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(accountE.Text) Then
                ' When IsNt reports the text empty and C_Valuta is 1001, this branch does nothing;
                ' in every other numeric case the value is formatted and Command1 is enabled and
                ' focused.
                If IsNt(accountE.Text) = True And C_Valuta = 1001 Then
                Else
                    ControllaVirgola(accountE.Text)
                    accountE.Text = FormatNumber(accountE.Text, 2)
                    Command1.Enabled = True
                    Command1.Focus()
                End If

            ElseIf IsNt(accountE.Text) = True And C_Valuta = 1001 Then
                accountE.Focus()
                With accountE
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub AccountE_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles accountE.Enter
        On Error Resume Next
        ' The converted amount is filled in only when accountE is empty, so a value already there
        ' survives re-entry; double-click is the way to force it.
        If IsNt(accountE.Text) = True Then
            If IsNt(account.Text) = False And IsNt(C_Valuta) = False Then

                accountE.Text = FormatNumber(F_CambioInforEuro(account.Text + 0, CDate(Data_report.Text), DataCombo4.Text), 2)
            End If
        End If

        With accountE
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub
	
    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
        On Error Resume Next

        ' Focus is sent to DCBItem, but the method does not exit here, so the checks below still
        ' run.
        If IsNt(C_Conto) = True Then DCBItem.Focus()
        ' For accounts where F_UsaBadge is true, the user is sent to DataCombo2 until N_Badge has
        ' a value.
        If F_UsaBadge(C_Conto) = True Then
            If IsNt(N_Badge) = True Then
                With DataCombo2 : .Focus() : End With : Exit Sub
            End If
        End If

        ' IdContoLeggi is called with these two shared variables rather than with C_Conto and
        ' C_IdGruppo_1 directly; C_IdGruppo_1 is converted to Double first.
        Variabile_passaggio = C_Conto
        Variabile_passaggio1 = CDbl(C_IdGruppo_1)

        ' When IdContoLeggi returns true, a contact is required, and focus goes to DataCombo2
        ' while C_Contatto is empty.
        If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
            If IsNt(C_Contatto) = True Then
                With DataCombo2 : .Focus() : End With : Exit Sub
            End If

        End If

        With Description
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' The event fires only on a committed user choice. A Nothing selection is ignored. Focusing
    ''' Description re-runs Description_Enter, which now finds C_Contatto set.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted

        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        C_Contatto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        Description.Enabled = True : Description.Focus()
    End Sub
End Class
