' Collects the inputs for one accounting entry. These are a project, its operating site and
' administrative site, a budget item (account) with its budget and spent figures, an optional
' contact, and a credit amount shown as a percentage of an original total. The handlers share
' module-level variables such as C_ProgettoRendiconto, C_SedeC, C_SedeAmm, C_Conto and C_Contatto,
' and later handlers read what earlier ones stored. Enter or Tab moves focus from project to site,
' to administrative site (only when UsaSedeAmm is true), to budget item, and then to Data or
' DataCombo2. Closing empties a temporary table named after the computer.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class M_Partitadoppia_Ripartisci
    Inherits System.Windows.Forms.Form

    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents Command13 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command14 As System.Windows.Forms.Button
    Public WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As ComboBox
    Public WithEvents ComboSedeAmm As ComboBox
    Public WithEvents ComboSede As ComboBox
    Public WithEvents DcProgetto As ComboBox
    Public WithEvents DcBItem As ComboBox
    Public WithEvents PropOrigine As TextBox
    Public WithEvents TotaleOriginale As TextBox
    Public WithEvents avere As TextBox
    Public WithEvents DareOrigine As TextBox
    Public WithEvents AvereOrigine As TextBox
    ''' <summary>
    ''' Command6 saves this grid's scroll position and current row before Visualizza reloads it.
    ''' </summary>
    Public WithEvents DataGrid1 As DataGridView

    ''' <summary>
    ''' Fills DataCombo2 only with contacts joined to the current account through
    ''' BudgetsCoFinanziati; the group by keeps one entry per contact even if it has several rows
    ''' for that account.
    ''' </summary>
    Private Sub Carica_CoFinanziatore()

        ' The account id is concatenated into the query text, so there is nothing to filter by
        ' without it.
        If IsNothing.IsNt(C_Conto) Then Exit Sub


        VariabiliComuni.sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_Conto
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà "

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY NomeSocietà"

        CaricaCB(DataCombo2, VariabiliComuni.sql, "nomesocietà", "idcontatto")
        ' From here any runtime error, for example in the name lookup, is skipped and the
        ' procedure simply ends.
        On Error Resume Next

        ' Reselects the previously chosen contact by putting its company name into the combo text.
        If Not IsNothing.IsNt(C_Contatto) Then DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
    End Sub
    ''' <summary>
    ''' Same loading as Carica_CoFinanziatore but with every contact, unfiltered; DCBItem_Leave
    ''' calls it when F_UsaBadge is true for the account.
    ''' </summary>
    Private Sub CaricaBadge()

        VariabiliComuni.sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY NomeSocietà"

        CaricaCB(DataCombo2, VariabiliComuni.sql, "nomesocietà", "idcontatto")

        On Error Resume Next

        If Not IsNothing.IsNt(C_Contatto) Then DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
    End Sub
    ''' <summary>
    ''' Shows (DareOrigine + AvereOrigine) / TotaleOriginale * 100 with four decimals, e.g. Dare 0,
    ''' Avere 250, total 1000 gives 25 shown as 25.0000; it returns early when both amounts are
    ''' empty or the total is empty.
    ''' </summary>
    Private Sub VisualizzaProporzione()
        If IsNothing.IsNt(DareOrigine.Text) And IsNothing.IsNt(AvereOrigine.Text) Then Exit Sub
        If IsNothing.IsNt(TotaleOriginale.Text) Then Exit Sub

        Dim totale As Decimal = DareOrigine.Text

        ' Adding 0 makes VB convert the text to a number so + adds rather than concatenates
        ' strings.
        totale += AvereOrigine.Text + 0
        PropOrigine.Text = totale / (TotaleOriginale.Text + 0) * 100
        PropOrigine.Text = FormatNumber(PropOrigine.Text, 4)

    End Sub

    ''' <summary>
    ''' Selects the whole text for overtyping. If a debit amount already exists, the credit is
    ''' forced to 0.00 and focus jumps to Description, so only one side of the entry is filled.
    ''' </summary>
    Private Sub AvereOrigine_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles AvereOrigine.Enter
        With AvereOrigine
            Call .Select(0, Len(.Text))
        End With
        If Not IsNothing.IsNt(DareOrigine.Text) Then
            AvereOrigine.Text = FormatNumber(0, 2)
            Description.Focus()
        End If
    End Sub

    ''' <summary>
    ''' On Enter (13) or Tab (9) the key is swallowed and the credit is normalised. Numeric text
    ''' goes through ControllaVirgola via the shared ImportoConVirgola and is formatted to two
    ''' decimals while the debit becomes 0.00; anything else becomes 0.00.
    ''' </summary>
    Private Sub AvereOrigine_KeyPress(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AvereOrigine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If VB.IsNumeric(AvereOrigine.Text) And Not IsNothing.IsNt(AvereOrigine.Text) Then
                ImportoConVirgola = AvereOrigine.Text

                Call ControllaVirgola(ImportoConVirgola)

                AvereOrigine.Text = FormatNumber(ImportoConVirgola, 2)
                DareOrigine.Text = FormatNumber(0, 2)

            Else
                AvereOrigine.Text = FormatNumber(0, 2)

            End If
            Description.Focus()
            ' Runs after both amounts are rewritten so the percentage and balance use the new
            ' values.
            Call VisualizzaProporzione()
            Call Calcola_balance()
        End If
    End Sub

    ''' <summary>
    ''' Copies the credit into the avere box with two decimals; a conversion error on non-numeric
    ''' text is skipped, leaving avere as it was.
    ''' </summary>
    Private Sub AvereOrigine_Leave(eventSender As System.Object, eventArgs As System.EventArgs) Handles AvereOrigine.Leave
        On Error Resume Next
        If Not IsNothing.IsNt(AvereOrigine.Text) Then
            avere.Text = FormatNumber(AvereOrigine.Text, 2)
        Else
            avere.Text = FormatNumber(0, 2)
        End If
    End Sub

    ''' <summary>
    ''' Records the first visible row and the current row in PosStart1 and PosDgv1 so the position
    ''' can be restored after Visualizza reloads the grid.
    ''' </summary>
    Private Sub Command6_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command6.Click
        If Not IsNothing.IsNt(DataGrid1.Rows.Count) Then
            On Error Resume Next
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            ' Preset to 0 so that, if there is no current row and the next read fails under On
            ' Error Resume Next, the saved row is the first.
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index
            Me.Cursor = Cursors.AppStarting


            Call Visualizza()
            Me.Cursor = Cursors.Default

            N_riga = 0

            DcBItem.Focus()
        End If
    End Sub

    ''' <summary>
    ''' For accounts where F_UsaBadge is true, the contact list is reloaded with all contacts and
    ''' focus goes straight to it.
    ''' </summary>
    Private Sub DCBItem_Leave(eventSender As System.Object, eventArgs As System.EventArgs) Handles DcBItem.Leave
        If Not IsNothing.IsNt(C_Conto) Then
            If F_UsaBadge(C_Conto) Then
                CaricaBadge()
                DataCombo2.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' For project ids above 10000001 the site comes from Sede_progetto, the administrative site
    ''' falls back to C_sedeAmmOrigine when unset, and both combos show the city names. The budget
    ''' items are reloaded for any project.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(eventSender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(C_ProgettoRendiconto) And (C_ProgettoRendiconto > 10000001) Then
                C_SedeC = Sede_progetto(C_ProgettoRendiconto)
                If Not IsNothing.IsNt(C_SedeC) Then
                    If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_sedeAmmOrigine) Then C_SedeAmm = C_sedeAmmOrigine
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                    ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
                End If
            End If
            CaricaDcBItem()
            ComboSede.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen site id, defaults the administrative site if needed, then moves to the
    ''' administrative site or, when UsaSedeAmm is false, directly to the budget item.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then

        Else
            C_SedeC = ComboSede.SelectedValue
            ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_sedeAmmOrigine) Then
                C_SedeAmm = C_sedeAmmOrigine
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DcBItem.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' For project ids above 10000001 the site was already derived from the project, so entering
    ''' this combo sends focus onward.
    ''' </summary>
    Private Sub ComboSede_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles ComboSede.Enter
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And (C_ProgettoRendiconto > 10000001) Then
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_sedeAmmOrigine) Then C_SedeAmm = C_sedeAmmOrigine
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DcBItem.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Focus advances only when an administrative site is known; otherwise it stays here.
    ''' </summary>
    Private Sub ComboSede_KeyPress(eventSender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_sedeAmmOrigine) Then C_SedeAmm = C_sedeAmmOrigine
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If Not IsNothing.IsNt(C_SedeAmm) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DcBItem.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the account and the group from Conto_Collegato, then reads the account's Conti row
    ''' for its project. S_budget shows the budget only when Idmastro is 4 and is 0 otherwise;
    ''' Saldo1 shows the spent amount.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles DcBItem.SelectionChangeCommitted
        If DcBItem.SelectedValue Is Nothing Then

        Else
            C_Conto = DcBItem.SelectedValue

            DcBItem.Text = DcBItem.GetItemText(DcBItem.SelectedItem)

            ' A selected item can still yield an empty account id; focus stays here until a valid
            ' one is chosen.
            If IsNothing.IsNt(C_Conto) Then
                DcBItem.Focus()
                Exit Sub
            End If
            C_IdGruppo = Conto_Collegato(C_Conto)


            TblInput = "select * from Conti where idconto = "
            TblInput = TblInput & C_Conto


            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd0.MoveFirst()
            C_Progetto = rrcd0.Fields("idprogetto").Value
            S_budget.Text = 0

            If rrcd0.Fields("Idmastro").Value = 4 Then
                S_budget.Text = FormatNumber(Valore_budget(C_ProgettoRendiconto, C_Conto), 2)

            End If

            Saldo1.Text = Speso_budget(0, C_Conto, C_ProgettoRendiconto, 0, 0)

            rrcd0.Close()
            Close_rrcd()
            ' Moving on to Data needs both the account and its linked group.
            If Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_IdGruppo) Then Data.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Shows the account as name plus report label joined by a space, with the text selected;
    ''' lookup errors are skipped.
    ''' </summary>
    Private Sub DCBItem_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DcBItem.Enter
        On Error Resume Next
        If Not IsNothing.IsNt(C_Conto) Then
            DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        End If

        DcBItem.Select(0, Len(DcBItem.Text))
    End Sub

    ''' <summary>
    ''' Keyboard counterpart of the selection handler. It sets the group and project only, without
    ''' refreshing the budget figures; errors such as MoveFirst on an empty recordset are skipped.
    ''' </summary>
    Private Sub DCBItem_KeyPress(eventSender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DcBItem.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNothing.IsNt(C_Conto) Then
                DcBItem.Focus()
                Exit Sub
            End If
            C_IdGruppo = Conto_Collegato(C_Conto)
            On Error Resume Next

            TblInput = "select * from Conti where idconto = "
            TblInput = TblInput & C_Conto
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd0.MoveFirst()
            C_Progetto = rrcd0.Fields("idprogetto").Value

            Close_rrcd()
            If Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_IdGruppo) Then Data.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Three cases: ids above 10000001 set both sites and reload items, exactly 10000001 only
    ''' reloads items, and any other id leaves focus where it is.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then

        Else
            C_ProgettoRendiconto = DcProgetto.SelectedValue
            DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

            If Not IsNothing.IsNt(C_ProgettoRendiconto) And (C_ProgettoRendiconto > 10000001) Then
                C_SedeC = Sede_progetto(C_ProgettoRendiconto)
                If Not IsNothing.IsNt(C_sedeAmmOrigine) Then
                    If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_sedeAmmOrigine) Then C_SedeAmm = C_sedeAmmOrigine
                End If
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
                Call CaricaDcBItem()
                ComboSede.Focus()
            ElseIf Not IsNothing.IsNt(C_ProgettoRendiconto) And (C_ProgettoRendiconto = 10000001) Then
                Call CaricaDcBItem()
                ComboSede.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Stores the administrative site id and, once it is set, moves on to the budget item.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub

        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If Not IsNothing.IsNt(C_SedeAmm) Then
            DcBItem.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Blocks this step until a project is chosen by sending focus back to the project combo. It
    ''' then shows the administrative site, defaulting to C_sedeAmmOrigine.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNothing.IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_sedeAmmOrigine) Then C_SedeAmm = C_sedeAmmOrigine
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub

    ''' <summary>
    ''' Enter or Tab advances only when an administrative site is set.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(eventSender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(C_SedeAmm) Then
                DcBItem.Focus()
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empties the temporary table whose name is templgg followed by NomePc, so each computer
    ''' clears its own rows, then closes the recordset and the form.
    ''' </summary>
    Private Sub Command1_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command1.Click
        Call EseguiSqlComm("delete  from templgg" & NomePc)
        Call Close_rrcd()
        Me.Close()
    End Sub
End Class
