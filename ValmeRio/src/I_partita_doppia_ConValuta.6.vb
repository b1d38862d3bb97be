' Main accounting menu form: each button loads another form through TreatForms.LoadForm and then
' hides this one. Most buttons first zero the shared globals Id_Transferhq, Id_Progetto,
' N_transizione and Sede_Passaggio. Some buttons also check that a required account is set up (the
' F_Conto… functions tested with IsNt), or check the AB_ permission flags and the user's site. The
' combo handlers drive data entry in this order: pick a project, then the competence site and
' administrative site, then the item/account, then the badge, contact or description. Both date
' boxes must hold valid dates before an account can be chosen.
Option Strict Off
Option Explicit On
Partial Friend Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form
    Private Sub ComContab16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComContab16.Click
        ' The shared values are zeroed before the next form loads, so anything that form reads
        ' from them starts at zero rather than from an earlier selection.
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        TreatForms.LoadForm("IncassoDonorPrivato", True)
        Me.Hide()
    End Sub
    Private Sub ComContab5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComContab5.Click
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0

        ' CREATE TABLE raises an error once the table already exists for this NomePc. Resume Next
        ' ignores that error, so the table is created on first use and reused afterwards.
        On Error Resume Next
        ' The table name is built by appending NomePc, so each distinct NomePc value gets its own
        ' scratch table.
        sql = "CREATE TABLE tmpStampaBuste" & NomePc & " ("
        sql = sql & vbCrLf & "[IDContatto] int NULL,"
        sql = sql & vbCrLf & "[Debito_Credito] nvarchar (7) NULL,"
        sql = sql & vbCrLf & "[DataBusta] smalldatetime NULL,"
        sql = sql & vbCrLf & "[Datareport] smalldatetime NULL,"
        sql = sql & vbCrLf & "[DataPagamento] smalldatetime NULL,"
        sql = sql & vbCrLf & "[IdValuta] int NULL,"
        sql = sql & vbCrLf & "[NumeroTransazione] int NULL,"
        sql = sql & vbCrLf & "[SaldoBusta] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[BusteTesta_IdBusta] int NULL,"
        sql = sql & vbCrLf & "[IdBusta] int NULL,"
        sql = sql & vbCrLf & "[ImportoLordo] Decimal (18,2) NULL ,"
        ' PagamentoSiNo is NOT NULL with no default, so every insert into this table must supply
        ' it.
        sql = sql & vbCrLf & "[PagamentoSiNo] bit NOT NULL,"
        sql = sql & vbCrLf & "[IdProgetto] int NULL,"
        sql = sql & vbCrLf & "[Debito_CreditoConguaglio] nvarchar (7) NULL,"
        ' idAutonumber is an identity column starting at 1, numbering rows in insertion order;
        ' inserts must not supply it.
        sql = sql & vbCrLf & "[idAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & "[IdSedelocale] int NULL,"
        sql = sql & vbCrLf & "[IdSedeAmm] int NULL,"
        sql = sql & vbCrLf & "[Tasso] decimal(18,6) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' Runs whether the table was just created or already existed, so GestioneBustePagaLoco
        ' always starts with an empty table.
        cn.Execute("delete from tmpStampaBuste" & NomePc)
        TreatForms.LoadForm("GestioneBustePagaLoco", True)
        Me.Hide()
    End Sub
    Private Sub ComContab7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComContab7.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        TreatForms.LoadForm("GestioneAcquisti", True)
        Me.Hide()
    End Sub
    Private Sub Command16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command16.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        TreatForms.LoadForm("TransferhqLocoIncassoDonor", True)
        Me.Hide()
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Dim R As Double
        ' If IsNt flags the account returned by F_ContoTransfers, a warning is shown and Exit Sub
        ' leaves this form visible.
        R = F_ContoTransfers()
        If IsNt(R) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        TreatForms.LoadForm("TransfersInviaPR", True)
        Me.Hide()
    End Sub
    Private Sub Command21_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command21.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        ' Same guard pattern, using the account from F_ContoTransfersDaLoco and a different
        ' warning text.
        If IsNt(F_ContoTransfersDaLoco()) Then MsgBox(S_WarnAccDebitsToNgo) : Exit Sub
        TreatForms.LoadForm("TransferhqToHq", True)
        Me.Hide()
    End Sub

    Private Sub Command27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command27.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        TreatForms.LoadForm("I_Contratto", True)
        Me.Hide()
    End Sub

    Private Sub Command28_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command28.Click
        ' Checks the site first and exits silently for any Id_SedeGlobale other than 1; only then
        ' are insert rights checked, with a message. Only Id_Progetto is reset here, so the other
        ' shared values keep their current contents.
        If Id_SedeGlobale <> 1 Then Exit Sub
        If AB_Inserisci = 0 Then MsgBox(S_NonAutorizzato) : Exit Sub
        Id_Progetto = 0
        Dim R As Double
        R = F_ContoTransfers()
        If IsNt(R) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        TreatForms.LoadForm("TransfersALocoCorrezione", True)
        Me.Hide()
    End Sub

    Private Sub Command30_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command30.Click
        ' NomeContabilità is set before I_Giroconto loads; none of the other shared values are
        ' reset.
        NomeContabilità = "Partitadoppia"
        TreatForms.LoadForm("I_Giroconto", True)
        Me.Hide()
    End Sub

    Private Sub Command40_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command40.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0

        Dim R As Double
        ' Command40, Command6 and Command7 all open TransfersHQCambiaValutaIE but with different
        ' checks. Command40 checks F_ContoPrestitiAProgetti, Command6 checks F_ContoTransfers, and
        ' Command7 checks both in sequence. All three show the same warning text.
        R = F_ContoPrestitiAProgetti()
        If IsNt(R) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        TreatForms.LoadForm("TransfersHQCambiaValutaIE", True)
        Me.Hide()
    End Sub
    Private Sub Command41_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command41.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Dim R As Double
        R = F_ContoTransfers()
        If IsNt(R) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        TreatForms.LoadForm("Transferhq_IE", True)
        Me.Hide()
    End Sub
    Private Sub Command42_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command42.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        ' The guard uses F_ContoInviiTraloco and the more general S_WarnAccMissing message.
        Dim R As Double = F_ContoInviiTraloco()
        If IsNt(R) Then MsgBox(S_WarnAccMissing) : Exit Sub
        TreatForms.LoadForm("TransfersLoanHq", True)
        Me.Hide()
    End Sub
    Private Sub Command55_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command55.Click
        ' All three permission flags must be nonzero. The first zero flag shows the message and
        ' stops the handler.
        If AB_Progetta = 0 Then MsgBox(S_NonAutorizzato) : Exit Sub
        If AB_Personale = 0 Then MsgBox(S_NonAutorizzato) : Exit Sub
        If AB_Inserisci = 0 Then MsgBox(S_NonAutorizzato) : Exit Sub
        ' The wait cursor covers the form load and is restored after the hide. No reset of the
        ' shared values is done on this path.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        TreatForms.LoadForm("PercipientiInserimento", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command59_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command59.Click
        If AB_Personale = 0 Then MsgBox(S_NonAutorizzato) : Exit Sub
        If AB_Inserisci = 0 Then MsgBox(S_NonAutorizzato) : Exit Sub
        If AB_Personale = 0 Then MsgBox(S_NonAutorizzato) : Exit Sub
        If AB_Progetta = 0 Then MsgBox(S_NonAutorizzato) : Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        TreatForms.LoadForm("gestionebustepagadipendentiinserimento", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Dim R As Double
        R = F_ContoTransfers()
        If IsNt(R) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        TreatForms.LoadForm("TransfersHQCambiaValutaIE", True)
        Me.Hide()
    End Sub
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Dim R As Double
        R = F_ContoTransfers()
        If IsNt(R) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        R = F_ContoPrestitiAProgetti()
        If IsNt(R) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        TreatForms.LoadForm("TransfersHQCambiaValutaIE", True)
        Me.Hide()
    End Sub
    Private Sub Command70_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command70.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        ' The checks run in order, so if the credits account is flagged, the debits account is
        ' never checked.
        If IsNt(F_ProgettiCreditiOng) Then MsgBox(S_WarnAccNgosCredits) : Exit Sub
        If IsNt(F_ProgettiDebiti_V_Ong) Then MsgBox(S_WarnAccDebitsToNgo) : Exit Sub
        TreatForms.LoadForm("TransfersProjToOng", True)
        Me.Hide()
    End Sub
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        ' Permission is checked before the site, the reverse of Command28. A user without insert
        ' rights gets the message at any site, while a non-1 site with rights exits silently.
        If AB_Inserisci = 0 Then MsgBox(S_NonAutorizzato) : Exit Sub
        If Id_SedeGlobale <> 1 Then Exit Sub
        TreatForms.LoadForm("TransfersAcquistoValuta", True)
        Me.Hide()
    End Sub
    Private Sub DCBItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
        ' KeyValue 46 is Keys.Delete. It clears both the stored account and the visible text, so
        ' the account can be unset from the keyboard.
        If e.KeyValue = 46 Then
            C_Conto = 0
            DCBItem.Text = ""
            Exit Sub
        End If
    End Sub
    Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        ' SelectedValue is Nothing when no item is bound or selected; leaving early keeps C_Conto
        ' unchanged.
        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' With Option Strict Off the selected value is converted implicitly to C_Conto's type.
        C_Conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        ' If the value is flagged by IsNt, DataCombo3 stays in its current state and the
        ' parameters are not loaded.
        If IsNt(C_Conto) Then Exit Sub

        DataCombo3.Enabled = True
        CaricaParametri()

        If IsNt(C_Conto) = False Then
            ' Three paths: a badge account relabels and shows DataCombo2 with a white background
            ' and focuses it. An account without a contact clears the contact and goes to
            ' Description. Otherwise DataCombo2 is enabled for picking a contact.
            If F_UsaBadge(C_Conto) = True Then
                Label5.Text = "Badge"
                DataCombo2.Enabled = True
                DataCombo2.Visible = True
                DataCombo2.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                DataCombo2.Focus()

            ElseIf F_UsaContatto(C_Conto) = False Then
                PD_Contatto = 0
                Description.Enabled = True
                DataCombo2.Text = ""
                Description.Focus()
            Else
                DataCombo2.Enabled = True
                DataCombo2.Focus()
            End If
        End If
        Exit Sub
ERR_NGP_Cmd:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        On Error Resume Next
        ' Focus is sent back to whichever date box is invalid, so the account combo cannot be used
        ' until both Data and Data_report hold dates.
        If IsDate(Data.Text) = False Then Data.Focus() : Exit Sub
        If IsDate(Data_report.Text) = False Then Data_report.Focus() : Exit Sub
        If IsNt(C_Conto) = False Then
            ' The displayed text is built in SQL by joining nomeconto and contoreport with a
            ' space, looked up by idconto.
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        Else
            DCBItem.Text = "Seleziona"
        End If
        ' Selecting the whole text lets the next keystroke replace it.
        DCBItem.Select(0, Len(DCBItem.Text))
    End Sub
    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Enter (13) or Tab (9) confirms the typed account. e.Handled stops the key's default
        ' processing.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            ' With no account chosen, focus goes straight to DataCombo2 and the parameters are not
            ' loaded.
            If IsNt(C_Conto) = True Then DataCombo2.Focus() : Exit Sub
            CaricaParametri()

            ' Same three-way routing as the selection handler, for accounts confirmed from the
            ' keyboard.
            If IsNt(C_Conto) = False Then
                If F_UsaBadge(C_Conto) = True Then
                    Label5.Text = "Badge"
                    DataCombo2.Enabled = True
                    DataCombo2.Visible = True
                    DataCombo2.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    DataCombo2.Focus()

                ElseIf F_UsaContatto(C_Conto) = False Then
                    C_Contatto = 0
                    Description.Enabled = True
                    DataCombo2.Text = ""
                    Description.Focus()
                Else
                    DataCombo2.Enabled = True
                    DataCombo2.Focus()
                End If
            End If
        End If

    End Sub
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_Progetto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        ' C_ProgettoRendiconto mirrors the chosen project and is what the later checks and lookups
        ' read.
        C_ProgettoRendiconto = C_Progetto
        ' Only ids strictly above 10000001 fill the site and currency fields; e.g. 10000001 itself
        ' skips straight to the Data focus.
        If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' The competence site comes from the project. The administrative site falls back to
            ' Id_SedeGlobale only when it is still unset, so an earlier choice survives.
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            If IsNt(C_SedeCompetenza) = False Then
                If IsNt(C_SedeAmm) = True Then
                    C_SedeAmm = Id_SedeGlobale
                End If
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

            End If
            If IsNt(C_Valuta) = True Then
                ' Currency id 1001 is used only when C_Valuta is unset; a previously chosen
                ' currency is kept.
                C_Valuta = 1001
            End If

            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        Data.Focus()
    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            ' Uses the C_ProgettoRendiconto set by a previous selection rather than reading the
            ' combo, so typing a name and pressing Enter does not by itself change the project.
            If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
                If IsNt(C_SedeCompetenza) = False Then
                    If IsNt(C_SedeAmm) = True Then
                        C_SedeAmm = Id_SedeGlobale
                    End If
                End If
                If IsNt(C_Valuta) = True Then
                    C_Valuta = 1001
                End If
                DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If
            ' Focus moves to Data on Enter or Tab whether or not the project qualified.
            Data.Focus()
        End If

    End Sub
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave

        ' Leaving the project combo reloads the item list through CaricaDcBitem, so the items
        ' offered follow the project just chosen.
        CaricaDcBitem()
    End Sub
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeCompetenza = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

        ' An already-chosen administrative site is kept. Only an unset one defaults to the user's
        ' site and gets its display text.
        If IsNt(C_SedeAmm) = True Then
            C_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If

        Frame2.Enabled = True
        DataGrid2.Visible = True
        ' From here on errors are ignored, so a missing TempLgg table for this NomePc does not
        ' stop focus from moving on.
        On Error Resume Next
        ' The UPDATE has no WHERE clause, so every row in this NomePc's TempLgg table takes the
        ' chosen competence site.
        cn.Execute("update TempLgg" & NomePc & " set idsedeCompetenza = " & C_SedeCompetenza)

        ' UsaSedeAmm decides whether the administrative site is asked for next or the item combo
        ' is reached directly.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Focus()
        Else
            DCBItem.Focus()
        End If

    End Sub
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        ' For a qualifying project the frame and grid are enabled and focus is passed on at once,
        ' so the user does not stop in this combo. Otherwise its text is selected for replacement.
        If C_ProgettoRendiconto > 10000001 Then ' riemppio i controlli
            Frame2.Enabled = True
            DataGrid2.Visible = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If IsNt(C_SedeAmm) = True Then
                C_SedeAmm = Id_SedeGlobale
            End If
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                DCBItem.Focus()
            End If
        Else
            ComboSede.Select(0, Len(ComboSede.Text))
        End If
    End Sub
End Class
