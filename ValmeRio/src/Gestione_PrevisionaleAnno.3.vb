' Keeps a project's annual forecast. On load it fills the lookup combos (contribution types,
' currencies, the project's accounts, a fixed list of ONG accounts, sites and activities) from the
' database, then shows the budget and the detail of the current row. State moves through shared
' variables rather than parameters: the selection handlers copy chosen ids into C_Conto,
' C_ContoRec, C_Valuta and C_SedeCompetenza, and C_Autonumber names the PrevisionaleAnno row that
' the save, delete and detail routines act on. A grid double-click or DataGridFiltra sets
' C_Autonumber, then reloads detail, budget and totals in that order. Enter, or a committed
' choice, in a combo moves focus along site, then ONG account (contribution type 3 only) or
' currency, then Mese0. The buttons check the AB_ permission flags before writing or opening other
' forms.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class Gestione_PrevisionaleAnno
    Inherits System.Windows.Forms.Form

    Public WithEvents lbl12 As System.Windows.Forms.Label
    Public WithEvents lbl11 As System.Windows.Forms.Label
    Public WithEvents lbl10 As System.Windows.Forms.Label
    Public WithEvents lbl9 As System.Windows.Forms.Label
    Public WithEvents lbl8 As System.Windows.Forms.Label
    Public WithEvents lbl7 As System.Windows.Forms.Label
    Public WithEvents lbl6 As System.Windows.Forms.Label
    Public WithEvents lbl5 As System.Windows.Forms.Label
    Public WithEvents lbl4 As System.Windows.Forms.Label
    Public WithEvents lbl3 As System.Windows.Forms.Label
    Public WithEvents lbl2 As System.Windows.Forms.Label
    Public WithEvents lbl1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Declared WithEvents because its Enter, KeyPress and SelectionChangeCommitted events are
    ''' handled below.
    ''' </summary>
    Public WithEvents DcBitemOng As System.Windows.Forms.ComboBox
    Public WithEvents Label10 As System.Windows.Forms.Label

    Private Sub Gestione_PrevisionaleAnno_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormGestione_PrevisionaleAnno()
        ' The translation call runs before any error handler is set, so a failure there leaves
        ' this handler; every later step runs under Resume Next, so a failing lookup leaves its
        ' control unchanged and loading goes on.
        On Error Resume Next
        FiltroConto = ""

        Testo27.Text = CStr(F_DateStart(Id_Progetto))

        On Error Resume Next
        'categoria conto ONG
        CaricaCB(DCTipoContributo, "SELECT IdTipoContributo, TipoContributo From tipocontributo where IdTipoContributo=1 or  IdTipoContributo= 7 or  IdTipoContributo= 2 or  IdTipoContributo= 3  ORDER BY TipoContributo", "TipoContributo", "IdTipoContributo")
        On Error Resume Next

        C_Conto = 0
        ' Visualizza_Budget uses NomeTabellaBudget as its FROM table, so it must be set before
        ' that query runs further down.
        NomeTabellaBudget = F_TabBudget(Id_Progetto)
        Id_Progetto = Id_Progetto
        Tasso.Text = F_TassoBudget(Id_Progetto)
        ' The currencies offered depend on the project's site.
        CaricaCB(DCValute, StringaCaricaValute(Sede_progetto(Id_Progetto)), "Descrizione", "ID")

        On Error Resume Next
        'Carica ITEM
        sql = "SELECT  "
        sql = sql & vbCrLf & " IDconto,"
        sql = sql & vbCrLf & " contoreport,"
        sql = sql & vbCrLf & " nomeconto"
        sql = sql & vbCrLf & " FROM conti"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " conti.idprogetto =" & Id_Progetto
        ' Accounts whose report code ends in '.0' are left out, as are accounts that appear in
        ' personale; grouping by every selected column only makes the rows distinct.
        sql = sql & vbCrLf & " and Not contoreport  like '%.0'"
        sql = sql & vbCrLf & " and not exists (select idconto from personale where personale.idconto=conti.idconto)"
        sql = sql & vbCrLf & " group by"
        sql = sql & vbCrLf & " IDconto,"
        sql = sql & vbCrLf & " contoreport,"
        sql = sql & vbCrLf & " nomeconto"
        sql = sql & vbCrLf & " Order by "
        sql = sql & vbCrLf & " contoreport"

        CaricaCB(DCBItem, sql, "NomeConto", "idconto")

        On Error Resume Next
        'Carica ITEM CONTO ONG
        sql = "SELECT  "
        sql = sql & vbCrLf & " IDconto,"
        sql = sql & vbCrLf & " contoreport,"
        sql = sql & vbCrLf & " nomeconto"
        sql = sql & vbCrLf & " FROM conti"
        sql = sql & vbCrLf & " where "
        ' The ONG list is not tied to the current project: it is read from a fixed project id and
        ' limited to idmastro 4 and group ids starting with B.
        sql = sql & vbCrLf & " conti.idprogetto =" & 10000001
        sql = sql & vbCrLf & " and Not contoreport  like '%.0'"
        sql = sql & vbCrLf & " and idmastro = 4" & " and idgruppi like " & "'B%'"
        sql = sql & vbCrLf & " group by"
        sql = sql & vbCrLf & " IDconto,"
        sql = sql & vbCrLf & " contoreport,"
        sql = sql & vbCrLf & " nomeconto"
        sql = sql & vbCrLf & " Order by "
        sql = sql & vbCrLf & " contoreport"

        CaricaCB(DcBitemOng, sql, "nomeconto", "idconto")

        Combo5.Text = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto)) 'Carica Valore(Ideale) valore budget 
        DCValute.Text = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto)) 'Carica Valore(Reale) valori effettivi

        ' Both currency boxes were set to the report currency's description, and C_Valuta gets the
        ' same id, so the box and the variable agree until DCValute commits a new choice.
        C_Valuta = F_ValutaReport(Id_Progetto)

        On Error Resume Next
        C_Sede = Sede_progetto(Id_Progetto)
        C_SedeCompetenza = Sede_progetto(Id_Progetto)

        Call Close_rrcd()


        ' A site with no value falls back to 1, and the DCSede list offers site 1 together with
        ' the project's own site.
        If IsNt(C_Sede) Then C_Sede = 1
        CaricaCB(DCSede, "Select * from elencosedi where idsede = 1 or idsede =" & C_SedeCompetenza, "Città", "idsede")

        On Error Resume Next
        ' The box is blanked first so that, when the project has no site, no earlier text stays.
        DCSede.Text = ""
        If Not IsNt(C_SedeCompetenza) Then DCSede.Text = CaricaValore("elencosedi", "Città", "idsede", C_SedeCompetenza)

        Call Ridimensiona()
        Call AzzeraDettaglio()
        Call Calcola_totali()
        Contatore = 0


        ' Visualizza_Budget reads C_Conto and NomeTabellaBudget, both set earlier in this handler.
        Call Visualizza_Budget()
        Call CaricaAttività()

        Call VisualizzaDettaglio()

        Exit Sub
Resume Next
    End Sub
    Private Sub Gestione_PrevisionaleAnno_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next

        ' The grid stretches with the form, leaving 29 pixels for the border; its height runs from
        ' its own top down to Frame1 with a 58-pixel gap. Example: a 900-high form, a 200-high
        ' Frame1 and a grid top of 100 give 900-200-100-58 = 542.
        DataGridAtt.Width = Me.Width - 29
        DataGridAtt.Height = Me.Height - Frame1.Height - DataGridAtt.Top - 58
        ' SetBounds pins the grid's left edge at 9 and keeps the size computed above.
        DataGridAtt.SetBounds(9, DataGridAtt.Top, DataGridAtt.Width, DataGridAtt.Height)

        Label25.Width = CDec(Me.Width)
        ' The height of 0 is ignored because only X, Y and Width are specified, so the label keeps
        ' its height and spans the full width at the top.
        Label25.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        ' Frame1 stays 45 pixels above the bottom edge; the grid height above subtracts
        ' Frame1.Height, so the two fit together only while the frame keeps that height.
        Frame1.SetBounds(Frame1.Left, (Me.Height - Frame1.Height) - 45, Frame1.Width, Frame1.Height)
    End Sub
    Private Sub Gestione_PrevisionaleAnno_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' The summary window opened by Command4 is closed together with this form before Back_Form
        ' runs.
        My.Forms.Gestione_RiepilogoPrevisionale.Close()

        Back_Form()
    End Sub

    Private Sub DataGridAtt_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGridAtt.DoubleClick

        If DataGridAtt.CurrentRow Is Nothing Then Exit Sub
        On Error Resume Next
        ' Rows whose IdAutonumber has no value are ignored.
        If Not IsNt(DataGridAtt.Rows.Item(DataGridAtt.CurrentRow.Index).Cells("IdAutonumber").Value) Then

            If IsNt(DataGridAtt.Rows.Count) Then Exit Sub
            On Error Resume Next

            ' The scroll offset and current row index are recorded in shared variables before the
            ' reload.
            PosStartt = DataGridAtt.FirstDisplayedScrollingRowIndex
            PosDgvt = 0
            PosDgvt = DataGridAtt.CurrentRow.Index
            C_Autonumber = CDbl(DataGridAtt.Rows.Item(DataGridAtt.CurrentRow.Index).Cells("IdAutonumber").Value)

            Call VisualizzaDettaglio()
            Call Visualizza_Budget()
            Call Calcola_totali()


            On Error Resume Next
            DCAttivita.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Public: shows the grid's first row in the detail. It does nothing when FiltroConto has no
    ''' value or the grid is empty, and it saves the previous scroll offset and row before moving to
    ''' row 0.
    ''' </summary>
    Public Sub DataGridFiltra()

        If IsNt(FiltroConto) Then Exit Sub
        If Not DataGridAtt.Rows.Count = 0 Then

            On Error Resume Next
            PosStartt = DataGridAtt.FirstDisplayedScrollingRowIndex
            PosDgvt = 0
            PosDgvt = DataGridAtt.CurrentRow.Index
            ' Row 0 is made current, as selecting it alone does not move CurrentRow, from which
            ' the detail below is read. Column 2 is the first visible one.
            DataGridAtt.CurrentCell = DataGridAtt.Rows(0).Cells(2)
            DataGridAtt.Rows(0).Selected = True

            ' The id is read from row 0 directly, which is the row just made current above.
            C_Autonumber = CDbl(DataGridAtt.Rows.Item(0).Cells("IdAutonumber").Value)

            Call VisualizzaDettaglio()
            Call Visualizza_Budget()
            Call Calcola_totali()

            On Error Resume Next
            DCAttivita.Focus()

        End If
    End Sub

    Private Sub CaricaAttività()
        If IsNt(Id_Progetto) Then Id_Progetto = 0

        ' Grouping by the description alone returns each activity once across all forecast rows of
        ' the project; a project id with no value is replaced by 0 first.
        CaricaCB(DCAttivita, "SELECT DescrizioneAttività " & " from Previsionaleanno" & " where idproposta=" & Id_Progetto & " group by DescrizioneAttività ", "DescrizioneAttività", "DescrizioneAttività")
        On Error Resume Next
        i = 0

    End Sub

    ''' <summary>
    ''' Puts into TotaleBudget the budget total of the account in C_Conto, summed over the rows of
    ''' the table named in NomeTabellaBudget.
    ''' </summary>
    Private Sub Visualizza_Budget()

        sql = "Select "
        sql = sql & vbCrLf & " idconto,"
        sql = sql & vbCrLf & " nomeconto,"
        sql = sql & vbCrLf & " contoreport,"

        ' N_revisione picks the column: 1 to 5 read BudgetRevised1 to BudgetRevised5; any other
        ' value reads BudgetApproved when the report currency id is 1001 and Budgetproposal
        ' otherwise. Whichever is chosen is aliased BudgetApproved, the only field read below.
        Select Case N_revisione
            Case 1
                sql = sql & vbCrLf & " cast(sum(BudgetRevised1) AS decimal(18, 2)) as BudgetApproved, "
            Case 2
                sql = sql & vbCrLf & " cast(sum(BudgetRevised2)  AS decimal(18, 2)) as BudgetApproved, "
            Case 3
                sql = sql & vbCrLf & " cast(sum(BudgetRevised3)  AS decimal(18, 2)) as BudgetApproved, "
            Case 4
                sql = sql & vbCrLf & " cast(sum(BudgetRevised4) AS decimal(18, 2)) as BudgetApproved, "
            Case 5
                sql = sql & vbCrLf & " cast(sum(BudgetRevised5) AS decimal(18, 2)) as BudgetApproved, "
            Case Else
                If F_ValutaReport(Id_Progetto) = 1001 Then
                    sql = sql & vbCrLf & " cast(sum(BudgetApproved) AS decimal(18, 2))as BudgetApproved, "
                Else
                    sql = sql & vbCrLf & " cast(sum(Budgetproposal) AS decimal(18, 2)) as BudgetApproved, "
                End If
        End Select

        ' The same currency test picks budget_ or expenses_ columns. The aliases alternate the
        ' first index and advance the second every two, so Budget7 is budget_1_4 and Budget8 is
        ' budget_2_4; none of them is read in this method.
        If F_ValutaReport(Id_Progetto) = 1001 Then

            sql = sql & vbCrLf & " sum(budget_1_1) as Budget1,"
            sql = sql & vbCrLf & " sum(budget_2_1) as Budget2,"
            sql = sql & vbCrLf & " sum(budget_1_2) as Budget3,"
            sql = sql & vbCrLf & " sum(budget_2_2) as Budget4,"
            sql = sql & vbCrLf & " sum(budget_1_3) as Budget5,"
            sql = sql & vbCrLf & " sum(budget_2_3) as Budget6,"
            sql = sql & vbCrLf & " sum(budget_1_4) as Budget7,"
            sql = sql & vbCrLf & " sum(budget_2_4) as Budget8,"
            sql = sql & vbCrLf & " sum(budget_1_5) as Budget9,"
            sql = sql & vbCrLf & " sum(budget_2_5) as Budget10,"
            sql = sql & vbCrLf & " sum(budget_1_6) as Budget11,"
            sql = sql & vbCrLf & " sum(budget_2_6) as Budget12 "


        Else
            sql = sql & vbCrLf & " sum(expenses_1_1) as Budget1,"
            sql = sql & vbCrLf & " sum(expenses_2_1) as Budget2,"
            sql = sql & vbCrLf & " sum(expenses_1_2) as Budget3,"
            sql = sql & vbCrLf & " sum(expenses_2_2) as Budget4,"
            sql = sql & vbCrLf & " sum(expenses_1_3) as Budget5,"
            sql = sql & vbCrLf & " sum(expenses_2_3) as Budget6,"
            sql = sql & vbCrLf & " sum(expenses_1_4) as Budget7,"
            sql = sql & vbCrLf & " sum(expenses_2_4) as Budget8,"
            sql = sql & vbCrLf & " sum(expenses_1_5) as Budget9,"
            sql = sql & vbCrLf & " sum(expenses_2_5) as Budget10,"
            sql = sql & vbCrLf & " sum(expenses_1_6) as Budget11,"
            sql = sql & vbCrLf & " sum(expenses_2_6) as Budget12 "
        End If

        sql = sql & vbCrLf & " FROM " & NomeTabellaBudget
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idconto=" & C_Conto
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " idconto,"
        sql = sql & vbCrLf & " nomeconto,"
        sql = sql & vbCrLf & " contoreport"

        ' rrcd0 is opened on the shared ADODB connection cn; ADO raises an error if it is still
        ' open, so it is closed again before the method returns.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' On an empty result or a null sum, TotaleBudget is left blank.
        TotaleBudget.Text = ""
        If Not rrcd0.EOF Then
            ' Only the first row is read; FormatNumber gives two decimals, e.g. 1234.5 shows as
            ' 1,234.50 in an English locale.
            If Not IsNt(rrcd0.Fields("BudgetApproved").Value) Then TotaleBudget.Text = FormatNumber(rrcd0.Fields("BudgetApproved").Value, 2)
        End If
        rrcd0.Close()
    End Sub

    Private Sub Anno_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles anno.Enter
        With anno
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Anno_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles anno.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        ' Enter (13) on a numeric year calls Ridimensiona; the key is handed back unchanged, so
        ' typing goes through normally.
        If KeyAscii = 13 Then
            If IsNumeric(anno.Text) Then Call Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' The three form-opening buttons need both AB_Progetta and AB_Inserisci; this form is only
        ' hidden, so its FormClosed handler and Back_Form do not run.
        If Not AB_Progetta Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        Else
            Call LoadForm("ControlloProceduraAcquisto", True)
            Me.Hide()
        End If
    End Sub
    Private Sub Command37_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command37.Click

        If Not AB_Progetta Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        Else
            Call LoadForm("ProventiPartnerPFin", True)
            Me.Hide()
        End If

    End Sub

    Private Sub Command63_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command63.Click
        If Not AB_Progetta Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        Else
            Call LoadForm("PFin_InvioFondi", True)
            Me.Hide()
        End If


    End Sub

    ' The buttons of the plan: Command5 saves the row shown (Mese11's Enter leads to it), Command7
    ' saves it again as a new row, Command3 deletes it, Command8 recalculates the rates and the
    ' totals, Command4 opens the summary (closed with this form), Command2 closes.
    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        ' Saving needs only AB_Inserisci, while the form-opening buttons also need AB_Progetta.
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Salvataggio()
        Ridimensiona()
    End Sub

    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        C_Autonumber = 0
        Salvataggio()
        Ridimensiona()
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If Not AB_Cancella Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        ' With no row id there is nothing to delete. After a confirmed delete the detail is
        ' cleared before the totals are recomputed.
        If IsNt(C_Autonumber) Then Exit Sub
        If MsgBox(S_Delete(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Apri_Cs()
            ' The delete goes through the SqlClient connection cs after Apri_Cs, not the ADODB
            ' connection cn, and passes the id as a parameter rather than as text in the SQL.
            Using Comando As New System.Data.SqlClient.SqlCommand("DELETE FROM PrevisionaleAnno WHERE IdAutonumber = @id", cs)
                Comando.Parameters.AddWithValue("@id", C_Autonumber)
                Comando.ExecuteNonQuery()
            End Using
            AzzeraDettaglio()
            Calcola_totali()
            Ridimensiona()
        End If
    End Sub

    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        ' AggiornaTassi runs first so that Calcola_totali sees whatever it changed.
        AggiornaTassi()
        Calcola_totali()
        Ridimensiona()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' Without a project there is nothing to summarise, so no summary form is opened.
        If IsNt(Id_Progetto) Then Exit Sub
        Call LoadForm("Gestione_RiepilogoPrevisionale", False)
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Close()
    End Sub

    Private Sub DCBitemOng_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBitemOng.Enter

        ' C_ContoRec is kept only for contribution type 3 or when no type is set; any other type
        ' resets it to 0 before the box text is looked up. All text is then selected so typing
        ' replaces it.
        If Not C_tipocontributo = 3 And Not IsNt(C_tipocontributo) Then C_ContoRec = 0
        With DcBitemOng
            .Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoRec)
        End With
        With DcBitemOng
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With


    End Sub

    Private Sub DCBitemOng_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBitemOng.KeyPress
        ' Enter (13) or Tab (9) moves on to the contribution type only once C_ContoRec has a
        ' value; otherwise focus stays here.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_ContoRec) Then
                DCTipoContributo.Focus()
            End If
        End If
    End Sub

    Private Sub DCBitemOng_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcBitemOng.SelectionChangeCommitted
        If DcBitemOng.SelectedValue Is Nothing Then Exit Sub

        ' The id is kept as a Double in C_ContoRec, which the Enter handler reads back; the text
        ' is reset to the item's display text.
        C_ContoRec = CDbl(DcBitemOng.SelectedValue)
        DcBitemOng.Text = DcBitemOng.GetItemText(DcBitemOng.SelectedItem)
        DCTipoContributo.Focus()
    End Sub
    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        ' Unlike the ONG box, the text is reloaded only when C_Conto has a value, so with no
        ' account the current text stays.
        If Not IsNt(C_Conto) Then
            With DCBItem
                .Text = CaricaValore("conti", "nomeconto", "idconto", C_Conto)
            End With
        End If
        With DCBItem
            .SelectionStart = 0
            .SelectionLength = Len(DCBItem.Text)
        End With
    End Sub

    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_Conto) Then
                DCTipoContributo.Focus()
            End If
        End If
    End Sub
    Private Sub DCBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem.SelectionChangeCommitted

        If DCBItem.SelectedValue Is Nothing Then Exit Sub

        ' C_Conto is the account Visualizza_Budget filters on; choosing here does not itself
        ' reload the budget total.
        C_Conto = CDbl(DCBItem.SelectedValue)
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        DCTipoContributo.Focus()
    End Sub

    Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCValute.SelectionChangeCommitted

        If DCValute.SelectedValue Is Nothing Then Exit Sub

        ' The chosen currency id goes to C_Valuta and focus moves to Mese0.
        C_Valuta = CDbl(DCValute.SelectedValue)
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
        Mese0.Focus()


    End Sub

    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        DCValute.Select(0, Len(DCValute.Text))
    End Sub
    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_Valuta) Then
                Mese0.Focus()
            End If
        End If
    End Sub
    '------------------------------Sede --------------------
    Private Sub DCSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then Exit Sub
        ' Only contribution type 3 goes through the ONG account box next; every other type skips
        ' straight to the currency.
        C_SedeCompetenza = CDbl(DCSede.SelectedValue)
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        If Not IsNt(C_SedeCompetenza) Then
            If C_tipocontributo = 3 Then
                DcBitemOng.Focus()
            Else
                DCValute.Focus()
            End If


        End If
    End Sub
End Class
