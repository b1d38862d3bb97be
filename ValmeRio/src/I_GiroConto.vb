' Form for moving an amount from a debit account to a credit account, each of which can be tied to
' a contact. Radio buttons Option13–15 decide how the debit account list is filtered and labelled,
' and Option10–12 reload the credit list through Carica_ContiCredito. The selected ids are kept in
' private Double fields that the combo handlers read and reset. Entering, committing or pressing
' Enter in the debit contact combo DataCombo2 either records the contact's badge, when the debit
' account uses badges, or derives the debit account from the contact's tipoanagrafica row. Leaving
' DcCredito sends focus to the credit contact combo DataCombo4 or to DcCTransitorio. The handlers
' build SQL in shared variables sql and TblInput and read through the shared recordset rrcd21, so
' each query overwrites the previous one.
Imports VB = Microsoft.VisualBasic
Partial Friend Class I_GiroConto
    Inherits System.Windows.Forms.Form
    Public WithEvents Option15 As System.Windows.Forms.RadioButton
    Public WithEvents Option14 As System.Windows.Forms.RadioButton
    Public WithEvents Option13 As System.Windows.Forms.RadioButton
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
    Public WithEvents DcCredito As System.Windows.Forms.ComboBox
    Public WithEvents DcCTransitorio As System.Windows.Forms.ComboBox
    Public WithEvents DCDebito As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Selected ids for accounts, project and contacts, held as Double and cleared by assigning 0;
    ''' the badge strings hold the badge text read for the chosen contact through F_Badge.
    ''' </summary>
    Private C_ContoDebito As Double
    Private C_progetto_Debito As Double
    Private N_BadgeCredito As String
    Private N_BadgeDebito As String
    Private C_ContoCredito As Double
    Private C_ContattoCredito As Double
    Private C_ContattoDebito As Double
    ''' <summary>
    ''' Rebuilds the DCDebito list from conti according to the checked option and then restores the
    ''' current debit account's text. Option13, or no option checked, shows project 10000001 plus
    ''' the debit project when one is set. Option14 and Option15 show a single project, either the
    ''' debit project or 10000001 as fallback. Every branch drops accounts whose contoreport ends in
    ''' ".0".
    ''' </summary>
    Private Sub Carica_ContiDebito()
        If Option13.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_progetto_Debito) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_Debito & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option14.Checked = True Then
            ' Option14 puts ContoReport first in both the label and the sort order. For example,
            ' with no debit project the filter reads "idprogetto = 10000001".
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_Debito) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & vbCrLf & C_progetto_Debito
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option15.Checked = True Then
            ' Same single-project filter as Option14, but the label and sort keep NomeConto first.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_Debito) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & vbCrLf & C_progetto_Debito
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_progetto_Debito) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_Debito & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If
        ' The list shows the NomeConto alias and stores idconto as the value, which is why the
        ' selected value can be read back as an account id.
        CaricaCB(DCDebito, sql, "NomeConto", "idconto")
        On Error Resume Next
        ' The label expression must match the one used in the query for the checked option,
        ' otherwise the restored text would not equal any list entry. The preceding On Error
        ' Resume Next keeps a failed lookup from interrupting the reload.
        If Not IsNt(C_ContoDebito) Then DCDebito.Text = CaricaValore("conti", If(Option14.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", C_ContoDebito)
    End Sub
    ''' <summary>
    ''' Delete without Shift clears the debit contact and returns focus to the account combo. F8
    ''' searches contacts using whatever the user has typed.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataCombo2.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_ContattoDebito = 0
            DataCombo2.Text = ""
            DCDebito.Focus()
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' The typed text goes through Controlla_Likestringa before being placed in each LIKE
            ' pattern. It is matched against the company name, the badge, and the combined "name
            ' badge" label.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            On Error Resume Next
            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            ' Reloading DataCombo2 can disturb the displayed texts, so both contact combos are set
            ' back to their stored contacts.
            If Not IsNt(C_ContattoCredito) Then DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)
            If Not IsNt(C_ContattoDebito) Then DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
        End If
    End Sub
    ''' <summary>
    ''' Stores the chosen contact. When the debit account uses badges, the contact only supplies a
    ''' badge and the account stays as it is. Otherwise the contact's type decides the debit
    ''' account.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub

        On Error Resume Next

        C_ContattoDebito = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        If Not IsNt(C_ContattoDebito) Then
            If F_UsaBadge(C_ContoDebito) = True Then
                N_BadgeDebito = ""
                If Not IsNt(C_ContattoDebito) Then
                    ' Id_Badge is shared state that F_Badge is given here, and the returned badge
                    ' is kept in N_BadgeDebito.
                    Id_Badge = C_ContattoDebito
                    N_BadgeDebito = F_Badge(Id_Badge)
                End If

                DCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)

                Descrizione.Focus()
                On Error Resume Next
                Exit Sub
            End If
        End If

        If Not IsNt(C_ContattoDebito) Then
            ' Joins the contact to its tipoanagrafica row. Only IDConto is read from the result,
            ' and it replaces the current debit account.
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto, " & _
                " tipoanagrafica.idconto1, " & _
                " contatti.IdContatto " & _
                " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & _
                " where idcontatto = " & C_ContattoDebito
            rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd21.EOF Then
                C_ContoDebito = rrcd21("idconto").Value

                Close_rrcd()
                If Not IsNt(C_ContoDebito) Then
                    DCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
                End If
                Descrizione.Focus()
            Else
                Close_rrcd()
            End If
        Else

            ' No contact chosen: a non-badge account cannot keep a stale contact or badge, so both
            ' are cleared.
            Close_rrcd()
            On Error Resume Next

            If F_UsaBadge(C_ContoDebito) = False Then
                C_ContattoDebito = 0
                DataCombo2.Text = ""
                N_BadgeDebito = ""
            End If


        End If
    End Sub
    ''' <summary>
    ''' Fills DataCombo2 only when a debit account is set. For badge accounts it lists all contacts.
    ''' For other accounts it appends the F_IdTipo clause so only matching contacts appear, and it
    ''' publishes the account and its linked account in Variabile_passaggio and
    ''' Variabile_passaggio1.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo2.Enter
        If Not IsNt(C_ContoDebito) Then
            If F_UsaBadge(C_ContoDebito) = True Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                On Error Resume Next
                CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
                If Not IsNt(C_ContattoDebito) Then DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
                ' When a badge is already recorded, this lookup by badge overwrites the text set
                ' from the contact id on the line above.
                If Not IsNt(N_BadgeDebito) Then DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", P_Badge)
                ' Selecting the whole text lets the next keystroke replace it, which suits the F8
                ' search that uses this text.
                DataCombo2.Select(0, Len(DataCombo2.Text))
                Exit Sub
            ElseIf Not IsNt(C_ContoDebito) Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
                sql = sql & F_IdTipo(C_ContoDebito)
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                On Error Resume Next
                CaricaCB(DataCombo2, sql, "NomeSocietà", "IdContatto")
                If Not IsNt(C_ContattoDebito) Then DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
                If Not IsNt(C_ContattoCredito) Then DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)
                Variabile_passaggio = C_ContoDebito
                Variabile_passaggio1 = Conto_Collegato(C_ContoDebito)
            Else
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                On Error Resume Next
                CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
                If Not IsNt(C_ContattoDebito) Then DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
            End If
        End If
        With DataCombo2
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter (character 13) confirms the debit contact. For a badge account it keeps the contact's
    ''' badge, clears the contact id and moves to Descrizione. Otherwise it resolves the account
    ''' from the contact.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Then
            On Error Resume Next
            If Not IsNt(C_ContoDebito) Then
                If F_UsaBadge(C_ContoDebito) = True Then
                    If Not IsNt(C_ContattoDebito) Then
                        Id_Badge = C_ContattoDebito
                        N_BadgeDebito = F_Badge(Id_Badge)
                    End If
                    ' After the badge has been captured, the contact id is no longer needed for a
                    ' badge account, so only N_BadgeDebito carries the choice forward.
                    C_ContattoDebito = 0
                    DCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
                    Descrizione.Focus()
                    Exit Sub
                End If
            End If
            ' Non-badge account with a contact: the contact's type row decides the account. If no
            ' row is found, the contact is cleared and focus stays on DataCombo2 for another
            ' choice.
            If Not IsNt(C_ContattoDebito) And F_UsaBadge(C_ContoDebito) = False Then
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " & _
                      " tipoanagrafica.IDConto, " & _
                      " tipoanagrafica.idconto1, " & _
                      " contatti.IdContatto " & _
                      " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & _
                      " where idcontatto = " & C_ContattoDebito
                rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rrcd21.EOF Then
                    C_ContoDebito = rrcd21("idconto").Value
                    Close_rrcd()

                    If Not IsNt(C_ContoDebito) Then DCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
                    Close_rrcd()
                    Descrizione.Focus()
                Else
                    Close_rrcd()
                    C_ContattoDebito = 0
                    DataCombo2.Focus()
                End If

            ElseIf Not IsNt(C_ContattoDebito) And IsNt(C_ContoDebito) Then
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto, " & _
                      " tipoanagrafica.idconto1, " & _
                      " contatti.IdContatto " & _
                      " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & _
                      " where idcontatto = " & C_ContattoDebito
                rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rrcd21.EOF Then
                    C_ContoDebito = rrcd21("idconto").Value
                    Close_rrcd()
                    If Not IsNt(C_ContoDebito) Then DCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)

                    Descrizione.Focus()
                Else
                    Close_rrcd()
                End If
            Else
                ' Nothing to resolve. On a badge account any contact is turned into a badge and
                ' then cleared, leaving focus on the contact combo.
                Close_rrcd()
                If F_UsaBadge(C_ContoDebito) = True Then
                    If Not IsNt(C_ContattoDebito) Then
                        Id_Badge = C_ContattoDebito
                        N_BadgeDebito = F_Badge(Id_Badge)
                    End If
                    C_ContattoDebito = 0
                    DataCombo2.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Commits the credit account id from the selected value and moves on to DcCTransitorio.
    ''' </summary>
    Private Sub DcCredito_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcCredito.SelectionChangeCommitted
        If DcCredito.SelectedValue Is Nothing Then Exit Sub

        C_ContoCredito = DcCredito.SelectedValue
        DcCredito.Text = DcCredito.GetItemText(DcCredito.SelectedItem)
        DcCTransitorio.Focus()
    End Sub
    Private Sub DcCredito_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DcCredito.KeyPress
        ' Enter (13) or Tab (9) only advances once a credit account is set, so an empty choice
        ' keeps focus here.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_ContoCredito) Then
                DcCTransitorio.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Decides where input goes after the credit account. With no account, focus goes to
    ''' DataCombo4. A badge account enables DataCombo4. Otherwise any previous credit contact and
    ''' badge are cleared, and IdContoLeggi, given the account and its linked account, chooses
    ''' between DcCTransitorio (False) and DataCombo4.
    ''' </summary>
    Private Sub DcCredito_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcCredito.Leave
        If IsNt(C_ContoCredito) Then
            DataCombo4.Focus()
            Exit Sub
        End If

        If Not IsNt(C_ContoCredito) Then
            ' Account and linked account are published in the shared variables before any contact
            ' combo is entered, matching what DataCombo2_Enter does for the debit side.
            Variabile_passaggio = C_ContoCredito
            Variabile_passaggio1 = Conto_Collegato(C_ContoCredito)
            Select Case F_UsaBadge(C_ContoCredito)
                Case True
                    DataCombo4.Enabled = True
                    DataCombo4.Focus()
                    Exit Sub
                Case Else
                    N_BadgeCredito = ""
                    C_ContattoCredito = 0
                    DataCombo4.Text = ""
                    Select Case IdContoLeggi(C_ContoCredito, Conto_Collegato(C_ContoCredito))
                        Case False
                            C_ContattoCredito = 0
                            DcCTransitorio.Enabled = True
                            DcCTransitorio.Focus()
                            Exit Sub
                        Case Else
                            DataCombo4.Enabled = True
                            DataCombo4.Focus()
                    End Select
            End Select
        End If

        If Not IsNt(C_ContoCredito) Then
            If F_UsaBadge(C_ContoCredito) = True Then
                DataCombo4.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The three credit options are kept mutually exclusive by hand. Unchecking a sibling fires its
    ''' own CheckedChanged, which does nothing because Checked is then False, so Carica_ContiCredito
    ''' runs once per selection.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            Carica_ContiCredito()
        End If
    End Sub
    Private Sub Option11_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            Carica_ContiCredito()
        End If
    End Sub
    Private Sub Option12_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            Carica_ContiCredito()
        End If
    End Sub
    ''' <summary>
    ''' Same exclusion for the debit options. Checking Option13 reloads DCDebito with the
    ''' both-projects, name-first list.
    ''' </summary>
    Private Sub Option13_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Option13.CheckedChanged
        If eventSender.Checked Then
            Option14.Checked = False
            Option15.Checked = False
            Carica_ContiDebito()
        End If
    End Sub
End Class
