' Event handlers and a loader for a form that picks an account, two amounts and a site.
' CaricaDcBitem fills the DCBItem combo with accounts from conti, using a query chosen by the
' checked option button, then shows C_Conto in it. Amounts are entered in order: confirming
' account enables and focuses accountE. accountE can be filled from account through
' F_CambioInforEuro, and confirming it enables Command1. Entering Description sends focus back to
' DCBItem or DataCombo2 while an account, badge or contact is still missing. ComboSede sets
' C_SedeCompetenza and gives Id_SedeAmm a default value.
Partial Friend Class S_Partitadoppia_D
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every branch queries conti for Idconto and a display text aliased NomeConto. Each one drops
    ''' rows whose ContoReport ends in .0 and a set of special accounts. The branches differ only in
    ''' which projects are allowed and whether the name or the report code comes first.
    ''' </summary>
    Private Sub CaricaDcBitem()


        Dim NomeConto As String


        ' Option12 and the final Else branch build the same query: general account 10000001, plus
        ' that project's accounts when C_progetto_2 is set, sorted by name.
        If Option12.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNothing.IsNt(C_progetto_2) Then
                '10000001 è il conto generico
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_2 & ") "

            End If


            sql = sql & vbCrLf & " )"
            ' LIKE '%.0' removes report codes ending in .0, so a ContoReport of 4.0 is dropped
            ' while 4.1 stays.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"


            ' NOT(
            sql = sql & vbCrLf & " and NOT("

            ' The NOT(...) list always excludes the F_ContoInvii, F_ContoTransfers and
            ' F_ContoPrestitiAProgetti accounts. Each of the next seven is appended only when IsNt
            ' does not reject it, so the parenthesis never holds fewer than three terms.
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & Funzioni_leggi_conto_fornitori.F_ContoPrestitiAProgetti()
            If Not IsNothing.IsNt(Id_ContoIntroiti) Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If Not IsNothing.IsNt(F_DareIntroitiDonor) Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If Not IsNothing.IsNt(F_AvereIntroitiDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If Not IsNothing.IsNt(F_AvereIntroitiLocoDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If Not IsNothing.IsNt(F_ContoTransfersDaLoco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            If Not IsNothing.IsNt(F_ContoInviiDaloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            If Not IsNothing.IsNt(F_ContoInviiTraloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()


            sql = sql & vbCrLf & ") "

            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        ElseIf Option10.Checked = True Then

            ' Option10 allows a single project: C_progetto_2 when set, otherwise only 10000001. It
            ' puts ContoReport before the name, so the list sorts by report code.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("

            sql = sql & vbCrLf & " idprogetto =  "
            If Not IsNothing.IsNt(C_progetto_2) Then
                sql = sql & C_progetto_2

            Else
                sql = sql & vbCrLf & " 10000001"
                '10000001 è il conto generico

            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"

            ' NOT(
            sql = sql & vbCrLf & " and NOT("
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & Funzioni_leggi_conto_fornitori.F_ContoPrestitiAProgetti()
            If Not IsNothing.IsNt(Id_ContoIntroiti) Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If Not IsNothing.IsNt(F_DareIntroitiDonor) Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If Not IsNothing.IsNt(F_AvereIntroitiDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If Not IsNothing.IsNt(F_AvereIntroitiLocoDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If Not IsNothing.IsNt(F_ContoTransfersDaLoco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            If Not IsNothing.IsNt(F_ContoInviiDaloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            If Not IsNothing.IsNt(F_ContoInviiTraloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option11.Checked = True Then
            ' Option11 uses the same single-project filter as Option10 but shows and sorts by name
            ' followed by report code.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If Not IsNothing.IsNt(C_progetto_2) Then
                sql = sql & C_progetto_2

            Else
                sql = sql & vbCrLf & " 10000001"
                '10000001 è il conto generico
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"

            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            ' NOT(
            sql = sql & vbCrLf & " and NOT("


            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & Funzioni_leggi_conto_fornitori.F_ContoPrestitiAProgetti()
            If Not IsNothing.IsNt(Id_ContoIntroiti) Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If Not IsNothing.IsNt(F_DareIntroitiDonor) Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If Not IsNothing.IsNt(F_AvereIntroitiDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If Not IsNothing.IsNt(F_AvereIntroitiLocoDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If Not IsNothing.IsNt(F_ContoTransfersDaLoco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            If Not IsNothing.IsNt(F_ContoInviiDaloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            If Not IsNothing.IsNt(F_ContoInviiTraloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()


            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNothing.IsNt(C_progetto_2) Then
                '10000001 è il conto generico
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_2 & ") "

            End If


            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"

            ' NOT(
            sql = sql & vbCrLf & " and NOT("


            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & Funzioni_leggi_conto_fornitori.F_ContoPrestitiAProgetti()
            If Not IsNothing.IsNt(Id_ContoIntroiti) Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If Not IsNothing.IsNt(F_DareIntroitiDonor) Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If Not IsNothing.IsNt(F_AvereIntroitiDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If Not IsNothing.IsNt(F_AvereIntroitiLocoDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If Not IsNothing.IsNt(F_ContoTransfersDaLoco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            If Not IsNothing.IsNt(F_ContoInviiDaloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            If Not IsNothing.IsNt(F_ContoInviiTraloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If


        ' CaricaCB binds NomeConto as display text and idconto as value; the list must be loaded
        ' before the text is set below.
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")

        ' Errors are ignored from here on, so a failing lookup leaves NomeConto unset and the
        ' combo text empty.
        On Error Resume Next

        ' Reads the name followed by the report code for C_Conto, the same order the Option11,
        ' Option12 and Else lists display.
        NomeConto = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

        DCBItem.Text = NomeConto

    End Sub

    ''' <summary>
    ''' A value IsNt rejects is cleared on entry, then all the text is selected so typing replaces
    ''' it.
    ''' </summary>
    Private Sub Account_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles account.Enter

        On Error Resume Next
        If IsNt(account.Text) Then
            account.Text = ""
        End If
        With account
            .SelectionStart = 0
            .SelectionLength = Len(.Text)

        End With
    End Sub
    Private Sub Account_KeyPress(ByVal eventSender As Object, ByVal eventArgs As Windows.Forms.KeyPressEventArgs) Handles account.KeyPress

        ' Only Enter (13) and Tab (9) trigger validation; other keys pass through.
        Select Case Asc(eventArgs.KeyChar)
            Case 13, 9
                If IsNumeric(account.Text) Then
                    ' When C_Valuta is above 1001, a value IsNt rejects does not advance. At 1001
                    ' or below, any numeric entry is accepted.
                    If IsNt(account.Text) And C_Valuta > 1001 Then

                    Else
                        Dim Testo As String = account.Text
                        ControllaVirgola(Testo)

                        ' FormatNumber rounds to two decimals, so 1234.567 becomes 1234.57 shown
                        ' with the locale's separators.
                        account.Text = FormatNumber(Testo, 2)

                        ' Enabling and focusing accountE moves the user on to the second amount
                        ' only after the first is accepted.
                        accountE.Enabled = True
                        accountE.Focus()
                    End If
                Else 'il dato non è numerico
                    ' A non-numeric entry never advances. With C_Valuta above 1001 and IsNt
                    ' holding, focus stays and the text is selected for retyping.
                    If IsNt(account.Text) And C_Valuta > 1001 Then
                        account.Focus()
                        With account 'se è zero seleziona tutto
                            .Select(0, Len(.Text))

                        End With
                    End If
                End If


        End Select
        ' A key whose code is 0 is marked handled so the control ignores it.
        eventArgs.KeyChar = Chr(Asc(eventArgs.KeyChar))
        If Asc(eventArgs.KeyChar) = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Recomputes accountE from account with the Data_report date and the DataCombo4 text. A bad
    ''' amount or date raises an error that is skipped, so accountE keeps its old text.
    ''' </summary>
    Private Sub AccountE_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles accountE.DoubleClick
        On Error Resume Next
        If Not IsNt(account.Text) And Not IsNt(C_Valuta) Then
            accountE.Text = FormatNumber(F_CambioInforEuro(CDbl(account.Text) + 0, CDate(Data_report.Text), DataCombo4.Text), 2)
        End If
    End Sub
    ''' <summary>
    ''' Same flow as Account_KeyPress, but the IsNt rule applies when C_Valuta equals 1001, and
    ''' success enables and focuses Command1.
    ''' </summary>
    Private Sub AccountE_KeyPress(ByVal eventSender As Object, ByVal eventArgs As Windows.Forms.KeyPressEventArgs) Handles accountE.KeyPress

        Select Case Asc(eventArgs.KeyChar)
            Case 13, 9
                If IsNumeric(accountE.Text) Then
                    If IsNt(accountE.Text) And C_Valuta = 1001 Then

                    Else
                        Dim Testo As String = accountE.Text
                        ControllaVirgola(Testo)

                        accountE.Text = FormatNumber(Testo, 2)


                        Command1.Enabled = True
                        Command1.Focus()
                    End If
                Else
                    If IsNt(accountE.Text) And C_Valuta = 1001 Then
                        accountE.Focus()
                        With accountE 'se è zero seleziona tutto
                            .Select(0, Len(.Text))

                        End With
                    End If
                End If
        End Select
        eventArgs.KeyChar = Chr(Asc(eventArgs.KeyChar))
        If Asc(eventArgs.KeyChar) = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub AccountE_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles accountE.Enter
        On Error Resume Next


        ' accountE is prefilled from account only while IsNt rejects its current text, so a typed
        ' value is not overwritten on entry.
        If IsNt(accountE.Text) Then
            If Not IsNt(account.Text) And Not IsNt(C_Valuta) Then
                accountE.Text = FormatNumber(F_CambioInforEuro(account.Text + 0, Data_report.Text, DataCombo4.Text), 2)
            End If

        End If
        With accountE
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub


    ''' <summary>
    ''' ScadenziarioYN follows the checkbox state after each click.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Check1.Click

        If Me.Check1.CheckState = CheckState.Checked Then
            ScadenziarioYN = True
        Else
            ScadenziarioYN = False
        End If
    End Sub

    Private Sub Description_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Description.Enter


        On Error Resume Next

        ' There is no Exit Sub here, so with no account the badge and contact checks still run
        ' after focus moves to DCBItem.
        If IsNt(C_Conto) Then
            DCBItem.Focus()
        End If

        ' An account flagged by F_UsaBadge needs N_Badge. Without it, focus goes to DataCombo2 and
        ' the description is not selected.
        If F_UsaBadge(C_Conto) = True Then
            If IsNt(N_Badge) Then
                DataCombo2.Focus()
                Exit Sub
            End If
        End If

        'qui tutta la storia di addebito ritenute in parite doppia 
        'leggi se è un dipendente



        Variabile_passaggio = C_Conto
        Variabile_passaggio1 = C_IdGruppo_1
        ' IdContoLeggi receives C_Conto and C_IdGruppo_1 through the two Variabile_passaggio
        ' fields. When it returns True, a C_Contatto is required, again chosen in DataCombo2.
        If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = True Then
            'leggi se ha un contratto 
            If IsNt(C_Contatto) Then
                DataCombo2.Focus()
                Exit Sub

            End If


        End If


        'seleziona scrittura sulla descrizione
        With Description
            ' The whole description is selected only when every earlier check has passed.
            .SelectionStart = 0
            .SelectionLength = Len(Description.Text)
        End With
    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        ' Nothing selected means no site to record, so nothing changes.
        If ComboSede.SelectedValue Is Nothing Then Exit Sub



        C_SedeCompetenza = ComboSede.SelectedValue

        ' Shows the selected item's display text rather than its value.
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

        ' Id_SedeAmm takes C_SedeCompetenza only while Id_SedeAmm is unset, so an earlier value
        ' survives later changes of ComboSede.
        If IsNt(Id_SedeAmm) And Not IsNt(C_SedeCompetenza) Then Id_SedeAmm = C_SedeCompetenza

        ' ComboSedeAmm shows the città of Id_SedeAmm from elencosedi.
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        ' Focus goes to ComboSedeAmm only when UsaSedeAmm is True, otherwise straight to Data.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Focus()
        Else
            Data.Focus()

        End If
    End Sub


End Class
