' Loads one project into the form and lets the user change its main project, area and funder from
' combos. Visualizza reads up to four tables through Riga, which looks each row up by Id_Progetto.
' Testo and Numero turn database nulls into "" and 0, so a missing row or field leaves a box empty
' or at zero instead of raising an error. Each combo's committed selection stores its id in a C_
' field. Enter or Tab then passes focus along a fixed chain, so the fields can be filled without
' the mouse.
Imports System.Data.SqlClient

Partial Friend Class Project
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows project Id_Progetto as Salvataggio stores it (progetti, progettitermine,
    ''' ProgettiTermineHq, AreaBilProgetti): the texts in the boxes and the ids in the C_ fields,
    ''' from which Shown then sets the combos' texts. The _old values let Salvataggio see a change.
    ''' </summary>
    Private Sub Visualizza()
        ' When a table has no row for the project, Riga returns a fresh row whose fields are
        ' DBNull, so every field read from it falls back to "" or 0.
        Dim P = Riga("progetti", "id"), T = Riga("progettitermine", "id")
        Number.Text = Testo(P("number"))
        C_Numero_old = Number.Text
        Description.Text = Testo(P("Description"))
        Description_old = Description.Text
        Titolobreve.Text = Testo(P("titolobreve"))
        tipo.Text = Testo(P("Type"))
        kindofproject.Text = Testo(P("kindofproject"))
        ProjectLocation.Text = Testo(P("ProjectLocation"))
        Iddatestart.Text = Testo(P("iddatestart"))
        Iddateend.Text = Testo(P("iddateend"))
        IdDateProroga.Text = Testo(P("IdDateProroga"))
        Report.Text = Testo(P("Report"))
        MesiExtra.Text = Testo(P("mesiExtra"))
        QuotaOng.Text = FormatNumber(Numero(P("QuotaOng")), 2)
        QuotaTerzi.Text = FormatNumber(Numero(P("QuotaTerzi")), 2)
        QuotaVal.Text = FormatNumber(Numero(P("QuotaVal")), 2)
        ' The three shares are summed after formatting, and the donor gets the rest of 100. For
        ' example, 20, 10 and 5 give 35.00, which leaves 65.00 for QuotaDonor.
        QuoteTotali.Text = FormatNumber(CDbl(QuotaOng.Text) + CDbl(QuotaVal.Text) + CDbl(QuotaTerzi.Text), 2)
        QuotaDonor.Text = FormatNumber(100 - CDbl(QuoteTotali.Text), 2)
        ' The stored 0 or 1 becomes Unchecked or Checked.
        Check1.CheckState = Numero(P("InfoEuro"))
        CheckBox1.CheckState = Numero(P("IncLoco"))
        C_Sede = Numero(P("idsede"))
        C_sede_old = C_Sede
        C_finanziatore = Numero(P("IdFinanziatore"))
        C_Valuta = Numero(P("IdValutaReport"))
        C_Quale = Numero(P("IdWhat"))
        C_settore = Numero(P("idconto"))
        Giorni.Text = Numero(T("Giorni"))
        C_Stato = Numero(T("IdStato"))
        Check2.CheckState = Numero(T("Audit"))
        C_ProgettoPrincipale = Numero(T("idprogettoprincipale"))
        ' This table is matched on IDprogetto, unlike progetti and progettitermine, which are
        ' matched on id.
        GiorniFR.Text = Numero(Riga("ProgettiTermineHq", "IDprogetto")("GiorniFinalReport"))
        Dim A = Riga("AreaBilProgetti", "idprogetto")
        C_Area = Numero(A("idareabil"))
        Check3.CheckState = Numero(A("CoFin"))
    End Sub

    ''' <summary>The row of Tabella whose Chiave is Id_Progetto, or an empty row when there is none.</summary>
    Private Function Riga(Tabella As String, Chiave As String) As DataRow
        Dim T As New DataTable
        Apri_Cs()
        ' Only the project id is passed as a parameter. The table and column names are joined into
        ' the text, so they must be the fixed names used in Visualizza.
        Using Comando As New SqlCommand("SELECT * FROM " & Tabella & " WHERE " & Chiave & " = @id", cs)
            Comando.Parameters.AddWithValue("@id", Id_Progetto)
            T.Load(Comando.ExecuteReader())
        End Using
        ' The connection is closed after each lookup, so Visualizza opens and closes cs once per
        ' table.
        cs.Close()
        ' When several rows match, only the first is used.
        Return If(T.Rows.Count = 0, T.NewRow(), T.Rows(0))
    End Function

    Private Shared Function Testo(Valore As Object) As String
        Return If(IsDBNull(Valore), "", CStr(Valore))
    End Function

    Private Shared Function Numero(Valore As Object) As Double
        Return If(IsDBNull(Valore), 0, CDbl(Valore))
    End Function

    ''' <summary>Creates the project's budget table when it does not exist yet.</summary>
    Private Sub Budget_Create()
        ' The budget table's name comes from the project id, and it is created only if it is not
        ' found.
        If Not TrovaTabella(F_TabBudget(Id_Progetto)) Then CreaTabellaBudget(F_TabBudget(Id_Progetto))
    End Sub

    ''' <summary>Saves the project.</summary>
    Private Sub Command1_Click(sender As Object, e As EventArgs) Handles Command1.Click
        Salvataggio()
    End Sub

    ''' <summary>Insert Financial Line: the funders' financial lines, in E_finanziatori.</summary>
    Private Sub Command2_Click(sender As Object, e As EventArgs) Handles Command2.Click
        LoadForm("E_finanziatori", True)
        ' Hiding this form after LoadForm leaves E_finanziatori in front.
        Me.Hide()
    End Sub

    Private Sub AxDataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles AxDataCombo1.SelectionChangeCommitted
        If AxDataCombo1.SelectedValue Is Nothing Then Exit Sub
        C_settore = AxDataCombo1.SelectedValue
        AxDataCombo1.Text = AxDataCombo1.GetItemText(AxDataCombo1.SelectedItem)
        DCProgetto.Focus()
    End Sub

    ''' <summary>The main project under which this project's statements are grouped.</summary>
    Private Sub DCProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCProgetto.SelectionChangeCommitted
        If DCProgetto.SelectedValue Is Nothing Then Exit Sub
        C_ProgettoPrincipale = DCProgetto.SelectedValue
        DCProgetto.Text = DCProgetto.GetItemText(DCProgetto.SelectedItem)
    End Sub

    Private Sub DCProgetto_Enter(sender As Object, e As EventArgs) Handles DCProgetto.Enter
        DCProgetto.Select(0, Len(DCProgetto.Text))
    End Sub

    Private Sub DCProgetto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DCProgetto.KeyPress
        ' Enter (13) or Tab (9) is swallowed and moves on. The chain runs AxDataCombo1,
        ' DCProgetto, DcAreaBil, DcFinanziatore, then Number.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            DcAreaBil.Focus()
        End If
    End Sub

    ''' <summary>The balance-sheet area of the project's activity.</summary>
    Private Sub DcAreaBil_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcAreaBil.SelectionChangeCommitted
        If DcAreaBil.SelectedValue Is Nothing Then Exit Sub
        C_Area = DcAreaBil.SelectedValue
        DcAreaBil.Text = DcAreaBil.GetItemText(DcAreaBil.SelectedItem)
    End Sub

    Private Sub DcAreaBil_Enter(sender As Object, e As EventArgs) Handles DcAreaBil.Enter
        DcAreaBil.Select(0, Len(DcAreaBil.Text))
    End Sub

    Private Sub DcAreaBil_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DcAreaBil.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            DcFinanziatore.Focus()
        End If
    End Sub

    ''' <summary>The funder's financial line; its type goes in tipo, which Salvataggio requires.</summary>
    Private Sub DcFinanziatore_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcFinanziatore.SelectionChangeCommitted
        If DcFinanziatore.SelectedValue Is Nothing Then Exit Sub
        C_finanziatore = DcFinanziatore.SelectedValue
        DcFinanziatore.Text = DcFinanziatore.GetItemText(DcFinanziatore.SelectedItem)
        ' The type is reread from the funder just chosen, so tipo always matches C_finanziatore
        ' after a selection.
        tipo.Text = CaricaValore("Finanziatore", "type", "idFinanziatore", C_finanziatore)
    End Sub

    Private Sub DcFinanziatore_Enter(sender As Object, e As EventArgs) Handles DcFinanziatore.Enter
        DcFinanziatore.Select(0, Len(DcFinanziatore.Text))
    End Sub

    Private Sub DcFinanziatore_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DcFinanziatore.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            Number.Focus()
        End If
    End Sub

    ''' <summary>F9 opens the financial lines, as F9 on the branch opens the branches.</summary>
    Private Sub DcFinanziatore_KeyUp(sender As Object, e As KeyEventArgs) Handles DcFinanziatore.KeyUp
        ' Shift = 0 means Shift is not held, so Shift+F9 does nothing here.
        If e.KeyCode = Keys.F9 And e.Shift = 0 Then Command2_Click(sender, e)
    End Sub

    Private Sub DcFinanziatore_Leave(sender As Object, e As EventArgs) Handles DcFinanziatore.Leave
        ' Leaving the combo refreshes tipo as well, so it follows a funder set without a committed
        ' selection, such as one loaded by Visualizza. With no funder set, tipo keeps its text.
        If Not IsNt(C_finanziatore) Then tipo.Text = CaricaValore("Finanziatore", "type", "idFinanziatore", C_finanziatore)
    End Sub
End Class
