' Lets the user pick an account, enter an amount and its converted counterpart, and choose the
' seat of competence, all through shared module-level state such as C_Conto, C_Valuta,
' C_progetto_2 and Id_sedeAmm. CaricaDcBitem builds one of four account queries depending on the
' checked option button, fills DCBItem and reselects the current C_Conto in it. The key handlers
' move focus in a fixed order, account then accountE then Command1, formatting each accepted
' amount to two decimals. The Enter handlers select the whole text, and the one for accountE
' prefills it with a conversion of account when it is empty. Description_Enter and the seat combo
' redirect focus to whatever the entry still needs.
Option Strict Off
Option Explicit On

Partial Friend Class S_Partita_doppia_dd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Date text that both conversion calls read; AccountE_Enter passes it through CDate.
    ''' </summary>
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Converted amount, filled from account by AccountE_Enter or AccountE_DoubleClick, or typed by
    ''' hand.
    ''' </summary>
    Public WithEvents accountE As System.Windows.Forms.TextBox
    Public WithEvents account As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Its text is the currency argument for both conversion calls.
    ''' </summary>
    Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Enabled only once accountE has been accepted with Enter or Tab.
    ''' </summary>
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents BadgeAddebitato As System.Windows.Forms.TextBox
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents NrPr As System.Windows.Forms.TextBox
    Public WithEvents Label13 As System.Windows.Forms.Label

    ''' <summary>
    ''' Option12 and the final Else branch list the accounts of project 10000001 plus those of
    ''' C_progetto_2 when it is set; Option10 and Option11 list a single project, C_progetto_2 or
    ''' 10000001 when it is not set. Option10 shows and orders the report code before the name, and
    ''' the other branches do the opposite. Every branch drops report codes ending in ".0" and a
    ''' fixed group of special accounts.
    ''' </summary>
    Private Sub CaricaDcBitem()
        If Option12.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            ' With C_progetto_2 = 5 the filter becomes (idprogetto = 10000001) or (idprogetto =
            ' 5); without it only the first term remains.
            If Not IsNt(C_progetto_2) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_2 & ") "
            End If
            sql = sql & vbCrLf & " )"
            ' LIKE '%.0' matches codes such as "3.0" but not "3.10", because only the last two
            ' characters must be ".0".
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("
            ' The first three account ids are always concatenated into the NOT group; each later
            ' one is added only when IsNt does not flag the helper's result.
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If Not IsNt(Id_ContoIntroiti()) Then
                sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            End If
            If Not IsNt(F_DareIntroitiDonor()) Then
                sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            End If
            If Not IsNt(F_AvereIntroitiDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            End If
            If Not IsNt(F_AvereIntroitiLocoDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            End If
            If Not IsNt(F_ContoTransfersDaLoco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            End If
            If Not IsNt(F_ContoInviiDaloco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            End If
            If Not IsNt(F_ContoInviiTraloco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            End If
            ' Closes the NOT group opened above; the branches share this parenthesis layout, so
            ' any added exclusion must stay inside it.
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option10.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            ' The report code comes first here, matching the expression used to reselect the
            ' current account at the end of the method.
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            ' Unlike Option12, this restricts to one project: C_progetto_2 when set, otherwise
            ' 10000001.
            If IsNt(C_progetto_2) Then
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
            If Not IsNt(Id_ContoIntroiti()) Then
                sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            End If
            If Not IsNt(F_DareIntroitiDonor()) Then
                sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            End If
            If Not IsNt(F_AvereIntroitiDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            End If
            If Not IsNt(F_AvereIntroitiLocoDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            End If
            If Not IsNt(F_ContoTransfersDaLoco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            End If
            If Not IsNt(F_ContoInviiDaloco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            End If
            If Not IsNt(F_ContoInviiTraloco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            End If
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option11.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_2) Then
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
            If Not IsNt(Id_ContoIntroiti()) Then
                sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            End If
            If Not IsNt(F_DareIntroitiDonor()) Then
                sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            End If
            If Not IsNt(F_AvereIntroitiDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            End If
            If Not IsNt(F_AvereIntroitiLocoDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            End If
            If Not IsNt(F_ContoTransfersDaLoco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            End If
            If Not IsNt(F_ContoInviiDaloco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            End If
            If Not IsNt(F_ContoInviiTraloco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            End If
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_progetto_2) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_2 & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If Not IsNt(Id_ContoIntroiti()) Then
                sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            End If
            If Not IsNt(F_DareIntroitiDonor()) Then
                sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            End If
            If Not IsNt(F_AvereIntroitiDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            End If
            If Not IsNt(F_AvereIntroitiLocoDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            End If
            If Not IsNt(F_ContoTransfersDaLoco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            End If
            If Not IsNt(F_ContoInviiDaloco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            End If
            If Not IsNt(F_ContoInviiTraloco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            End If
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If
        ' DCBItem shows the NomeConto alias and keeps idconto as the value, whichever branch built
        ' the query.
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")
        ' If the lookup below raises an error, the assignment is skipped and DCBItem keeps the
        ' text CaricaCB left.
        On Error Resume Next
        ' The display expression must match the one the chosen branch used, or the text would not
        ' equal any list entry; only Option10 puts contoreport first.
        DCBItem.Text = CaricaValore("conti", If(Option10.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", C_Conto)
    End Sub

    ''' <summary>
    ''' Selects all text on entry, so typing replaces the amount instead of adding to it.
    ''' </summary>
    Private Sub Account_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles account.Enter
        'qui modificato...prima controlla errori, poi controlla se è nothing
        On Error Resume Next
        If IsNt(account.Text) Then
            account.Text = ""
        End If
        With account
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub Account_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles account.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Only Enter (13) and Tab (9) trigger validation; every other key passes through
        ' unchanged.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(account.Text) Then
                'se c'è qualcosa nell'importo del progetto passo alla colonna euro
                If (IsNt(account.Text) And C_Valuta > 1001) Then
                Else
                    Dim Appoggio As String
                    Appoggio = account.Text
                    ' The text goes through ControllaVirgola before FormatNumber shows it with two
                    ' decimals, for example 1234.5 as 1,234.50 under English regional settings.
                    ControllaVirgola(Appoggio)
                    account.Text = FormatNumber(Appoggio, 2)

                    ' Enabling and focusing accountE fires AccountE_Enter, which may prefill the
                    ' converted amount.
                    accountE.Enabled = True
                    accountE.Focus()
                End If
            ElseIf (IsNt(account.Text) And C_Valuta > 1001) Then

                ' Non-numeric text while C_Valuta is above 1001 keeps the user in account with the
                ' text selected; in other cases focus does not move.
                account.Focus()
                With account
                    .Select(0, Len(.Text))
                End With
            End If
        End If

        ' The key code is written back, and a code of 0 would mark the key as handled so that it
        ' is suppressed.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the converted amount through Cambio from currency, amount and date, overwriting
    ''' what was typed.
    ''' </summary>
    Private Sub AccountE_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles accountE.DoubleClick
        On Error Resume Next
        If Not IsNt(account.Text) And Not IsNt(C_Valuta) Then
            accountE.Text = FormatNumber(Cambio(DataCombo4.Text, account.Text, Data_report.Text), 2)
        End If
    End Sub

    Private Sub AccountE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles accountE.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Works like the account handler, but the check uses C_Valuta = 1001, and an accepted
        ' value moves focus to Command1.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(accountE.Text) Then
                If (IsNt(accountE.Text) And C_Valuta = 1001) Then
                Else
                    Dim Appoggio As String
                    Appoggio = accountE.Text
                    ControllaVirgola(Appoggio)
                    accountE.Text = FormatNumber(Appoggio, 2)

                    Command1.Enabled = True
                    Command1.Focus()
                End If
            ElseIf (IsNt(accountE.Text) And C_Valuta = 1001) Then

                ' Non-numeric text with C_Valuta equal to 1001 keeps focus here with the text
                ' selected.
                accountE.Focus()
                With accountE
                    .Select(0, Len(.Text))
                End With
            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub AccountE_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles accountE.Enter
        'qui modificato...prima controlla errori, poi controlla se è nothing
        On Error Resume Next
        ' Prefills only an empty field, so a value the user typed survives when the field is
        ' entered again.
        If IsNt(accountE.Text) Then
            If Not IsNt(account.Text) And Not IsNt(C_Valuta) Then
                ' Adding 0 makes the amount text numeric under Option Strict Off; if the amount or
                ' the CDate of the date text fails, the statement is skipped and the field stays
                ' empty.
                accountE.Text = FormatNumber(F_CambioInforEuro(account.Text + 0, CDate(Data_report.Text), (DataCombo4.Text)), 2)
            End If
        End If
        With accountE
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Mirrors the checkbox into the shared ScadenziarioYN flag on each click.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click

        If Check1.CheckState = CheckState.Checked Then
            ScadenziarioYN = True
        Else
            ScadenziarioYN = False
        End If

    End Sub

    ''' <summary>
    ''' Checks in order that an account is chosen, that a badge is present when the account uses
    ''' one, and that a contact is present when IdContoLeggi requires one, then selects the
    ''' description text.
    ''' </summary>
    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
        On Error Resume Next
        ' Focus moves to DCBItem here, but the checks below still run.
        If IsNt(C_Conto) Then
            DCBItem.Focus()
        End If
        ' For an account that uses badges but has no N_Badge yet, focus goes to DataCombo2 and the
        ' description is not selected.
        If F_UsaBadge(C_Conto) Then
            If IsNt(N_Badge) Then
                DataCombo2.Focus()
                Exit Sub
            End If
        End If

        ' IdContoLeggi receives the account and group through the shared Variabile_passaggio
        ' variables; a True result with no C_Contato sends focus to DataCombo2.
        Variabile_passaggio = C_Conto
        Variabile_passaggio1 = C_IdGruppo_1
        If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = True Then
            If IsNt(C_Contatto) Then
                DataCombo2.Focus()
                Exit Sub
            End If
        End If
        With Description
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        ' SelectedValue is Nothing when no item is selected, and the handler then leaves all state
        ' unchanged.
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        C_SedeCompetenza = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        ' The administrative seat takes the competence seat only when it is still empty, so a seat
        ' chosen earlier is kept.
        If IsNt(Id_sedeAmm) And Not IsNt(C_SedeCompetenza) Then
            Id_sedeAmm = C_SedeCompetenza
        End If
        ' Shows the città of Id_sedeAmm from elencosedi, whether it was just copied or set before.
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_sedeAmm)
        ' UsaSedeAmm decides whether the user edits the administrative seat next or goes straight
        ' to Data.
        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            Data.Focus()
        End If
    End Sub

End Class
