' Serves as a launcher form for debit-note work. Each button either opens another form by name
' through TreatForms.LoadForm and then hides this one, or runs a named report through AccessReport
' against Percorso_db. Most of the form-opening buttons first turn away users whose
' AbilitazioneUtente.AB_Inserisci is False. On load the form fills the project combo, shows the
' title for the current Id_Progetto, purges empty contiforfait rows and fills DataGrid1 through
' Ridimensiona. The shared Ripeti flag links the buttons to Activated: a button that sets it
' before hiding makes the grid reload once when this form is activated again, and Id_Progetto, set
' from the combo or from a grid double-click, is read by the project buttons.
Imports System.Data.SqlClient

Partial Friend Class Avvio_NoteDebito
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Ridimensiona replaces this instance with a command created from cs, so its initial value is
    ''' never the one that runs the query.
    ''' </summary>
    Private Command As New SqlCommand
    ''' <summary>
    ''' Ridimensiona writes the SQL text that filled DataGrid1 into this field, keeping the grid's
    ''' query available as a string.
    ''' </summary>
    Private StringaExportDataGrid1 As String
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' The steps run in this order: the rights check, then setting Ripeti, then opening the target
    ''' form, then hiding. The flag is therefore already True when this form is activated again, and
    ''' Activated then reloads the grid.
    ''' </summary>
    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Ripeti = True
        TreatForms.LoadForm("ElaboraForfait", True)
        Me.Hide()
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        Ripeti = True
        TreatForms.LoadForm("NoteDebitoTutte", True)
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Unlike Command18 and Command2, this button leaves Ripeti alone, so returning from
    ''' InsContiForfait keeps the grid as it was; Command5 and Command7 behave the same way.
    ''' </summary>
    Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        TreatForms.LoadForm("InsContiForfait", True)
        Me.Hide()
    End Sub
    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        TreatForms.LoadForm("InsContiQuotaFissa", True)
        Me.Hide()
    End Sub
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Ripeti = True
        TreatForms.LoadForm("ElaboraBudgetFisso", True)
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Every path that closes this form ends here, including Command10's Me.Close, so Back_Form
    ''' runs once per close.
    ''' </summary>
    Private Sub Avvio_NoteDebito_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub
    ''' <summary>
    ''' This button has no AB_Inserisci check and does not set Ripeti, so any user can open
    ''' frmNoteDiDebito and the grid is not reloaded on return.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        TreatForms.LoadForm("frmNoteDiDebito", True)
        Me.Hide()
    End Sub
    Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each report button follows the same pattern: it shows the AppStarting cursor, passes
    ''' Percorso_db, a report name and 2 to AccessReport, then restores the Default cursor. If
    ''' AccessReport raises, the cursor stays as AppStarting.
    ''' </summary>
    Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
        Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "NoteDiDebitoEmesse", 2)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Command12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command12.Click
        Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "NoteDiDebitoDaEmettere", 2)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click
        Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "NoteDiDebitoRiepilogo1", 2)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command14.Click
        Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "NoteDiDebitoRiepilogo2", 2)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Command15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command15.Click
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        ' The rights check comes before the project check, so a user without insert rights sees
        ' S_NonAutorizzato even when no project is chosen.
        If IsNt(Id_Progetto) = True Then
            MsgBox(S_SelProj)
            Exit Sub
        End If

        If IsNt(DataGrid1.Rows.Count) = True Then
            MsgBox((DataCombo3.Text & vbCrLf & S_NoRcd))
            Exit Sub
        End If

        ' From here on, any runtime error only skips the failing statement. If .Rows(0) cannot be
        ' selected, the cursor change, Ripeti, the form load and the hide still run.
        On Error Resume Next
        With DataGrid1
            .Rows(0).Selected = True
            Me.Cursor = Cursors.AppStarting
            Ripeti = True
            TreatForms.LoadForm("NoteDebitoProgetto", True)
            Me.Hide()
            Me.Cursor = Cursors.Default
        End With

    End Sub
    Private Sub Command16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command16.Click
        Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "NoteDiDebitoRiepilogo3", 2)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Command23_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command23.Click
        Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "NoteDiDebitoRiepilogo", 2)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        TreatForms.LoadForm("ElaboraForfait", True)
        Me.Hide()
    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Me.Cursor = Cursors.AppStarting
        TreatForms.LoadForm("NoteDiDebitoModifica", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        TreatForms.LoadForm("ElaboraBudgetFissoProgetto", True)
        Me.Hide()
    End Sub
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        ' Here the project check runs before the rights check, the reverse of Command15, so
        ' S_SelProj is shown first when no project is set.
        If IsNt(Id_Progetto) = True Then
            MsgBox(S_SelProj)
            Exit Sub
        End If

        If IsNt(Id_Progetto) = False Then
            If AbilitazioneUtente.AB_Inserisci = False Then
                MsgBox(S_NonAutorizzato)
                Exit Sub
            End If
            If IsNt(Id_Progetto) = True Then
                MsgBox(S_SelProj)
                Exit Sub
            End If
            Me.Cursor = Cursors.AppStarting
            ' Ripeti is set so that, after NoteDebitoProgetto, the grid of projects with pending
            ' notes is rebuilt and reflects what was just entered.
            Ripeti = True
            TreatForms.LoadForm("NoteDebitoProgetto", True)
            Me.Hide()
            Me.Cursor = Cursors.Default
        End If
    End Sub
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        ' This opens ElaboraQuotaOng with the same AB_Inserisci check that the other calculation
        ' buttons make.
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Ripeti = True
        TreatForms.LoadForm("ElaboraQuotaOng", True)
        Me.Hide()
    End Sub
    ''' <summary>
    ''' SelectionChangeCommitted is raised only by a user choice, not by code that sets
    ''' DataCombo3.Text. The assignments made in Load and in the double-click handler therefore
    ''' never come back through here. A Nothing SelectedValue leaves Id_Progetto unchanged.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        Id_Progetto = 0
        Id_Progetto = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)

        ' Moving focus to Command8 means a following Enter or Space press runs the manual
        ' debit-note entry for the project just chosen.
        Command8.Focus()
    End Sub
    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        ' The idprogetto and titolobreve cells come from the two columns selected in Ridimensiona.
        ' The id goes to Id_Progetto, and the title is only copied into the combo text, so the
        ' combo's SelectedValue may still point at an earlier item.
        Id_Progetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value
        DataCombo3.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("titolobreve").Value
    End Sub
    Private Sub Avvio_NoteDebito_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Captions are translated first, so the later data loading runs on a form that already
        ' shows the client's language.
        TraduciFormAvvio_NoteDebito()

        ' The combo query returns every project, not only those with pending notes. CaricaCB
        ' receives titolobreve as the display column and id as the value column, and it is the
        ' value column that SelectionChangeCommitted copies into Id_Progetto.
        TblInput = "Select "
        TblInput = TblInput & " id, progetti.titolobreve"
        TblInput = TblInput & " from progetti"
        TblInput = TblInput & " order BY progetti.TitoloBreve"
        CaricaCB(Me.DataCombo3, TblInput, "titolobreve", "id")


        ' This statement covers the rest of Load. If CaricaValore, the delete or Ridimensiona
        ' raise an error, Load moves on instead of stopping.
        On Error Resume Next
        Me.DataCombo3.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

        ' The delete needs quotafissa = 0 together with a quotaforfait that is zero or NULL. A row
        ' with quotaforfait NULL and quotafissa 0 is removed. A row with quotaforfait 0 and
        ' quotafissa 5 is kept, and so is any row whose quotafissa is NULL, because NULL = 0 is
        ' not true in SQL.
        sql = "delete from contiforfait  where (quotaforfait=0 or  quotaforfait is null) and quotafissa =0"
        EseguiSqlComm(sql)
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Ridimensiona lists each project that has at least one NoteDiDebito row, reached through
    ''' conti, whose IDNota is NULL or 0. GROUP BY collapses the many pending rows of one project
    ''' into a single grid row, and the rows are sorted by title. It runs from Load and again from
    ''' Activated whenever Ripeti is set.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        TblInput = "Select "
        TblInput = TblInput & " conti.IdProgetto, progetti.TitoloBreve"
        TblInput = TblInput & " FROM         NoteDiDebito "
        TblInput = TblInput & " INNER JOIN conti ON NoteDiDebito.IDConto = conti.IdConto"
        TblInput = TblInput & " INNER JOIN progetti ON conti.IdProgetto = progetti.ID"
        TblInput = TblInput & " WHERE "
        TblInput = TblInput & " ((NoteDiDebito.IDNota IS NULL)"
        TblInput = TblInput & " OR"
        TblInput = TblInput & " (NoteDiDebito.IDNota = 0)) "
        TblInput = TblInput & " GROUP BY conti.IdProgetto, progetti.TitoloBreve"
        TblInput = TblInput & " order BY progetti.TitoloBreve"

        ' cs is opened by Apri_Cs before a command is created from it, and it is handed to
        ' Cs_close only after the reader's rows have been loaded and the grid bound.
        Apri_Cs()
        ' A fresh DataTable on every call keeps the columns and rows of the previous load from
        ' carrying over; the later Clear then acts on an already empty table.
        Elenco = New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = TblInput

        StringaExportDataGrid1 = Command.CommandText

        Elenco.Clear()
        ' DataTable.Load reads the reader's full result into Elenco, so the grid depends only on
        ' the table and not on the open command.
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()

        Dim bindingSource As New BindingSource()

        bindingSource.DataSource = Elenco

        DataGrid1.ReadOnly = False
        ' Binding through a BindingSource makes the grid generate its columns from Elenco, one per
        ' selected field, before the loop below styles them.
        DataGrid1.DataSource = bindingSource

        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in a DataGridViewAutoFilterColumnHeaderCell built
                ' from the current header cell. The font size 10.2 is given in pixels, not points.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        ' RowTemplate.Height applies only to rows created after it is set. The F12 handler in
        ' DataGrid1_KeyUp applies the same height of 19 to rows that already exist.
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)

        ' ReadOnly is switched off only while binding and styling run, then set back, so users
        ' cannot edit the listed projects.
        DataGrid1.ReadOnly = True
        On Error Resume Next

        ' Column 0 holds conti.IdProgetto and is hidden, though still readable by
        ' DataGrid1_DoubleClick. Column 1 holds TitoloBreve and is 300 pixels wide.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 300
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(1).ReadOnly = True
        Next

    End Sub

    ''' <summary>
    ''' F12 restores the 19-pixel height on the template and on every existing row, for example
    ''' after a user has resized rows by hand. Every other key does nothing.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else : End If
    End Sub

    ''' <summary>
    ''' Activated is raised each time this form regains focus. Clearing Ripeti before calling
    ''' Ridimensiona limits the reload to once per button press, so plain focus changes do not rerun
    ''' the query.
    ''' </summary>
    Private Sub Avvio_NoteDebito_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated

        If Ripeti = True Then
            Ripeti = False
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Id_LinguaClient selects one of the EN, ES, PO or FR caption sets. Any other value, including
    ''' an empty or unknown code, falls to Case Else and gets the Italian captions. Any control that
    ''' fails to take its text is skipped by On Error Resume Next.
    ''' </summary>
    Private Sub TraduciFormAvvio_NoteDebito()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                _SSTab1_TabPage0.Text = "Basic Data"
                _SSTab1_TabPage1.Text = "Compute"
                _SSTab1_TabPage2.Text = "Prints"
                Command1.Text = "DN. from Exp. Diversions"
                Command11.Text = "DN Issued"
                Command12.Text = "DN to be issued"
                Command13.Text = "Summary DN"
                Command14.Text = "Summary Debit Notes"
                Command15.Text = "Submit DN Project"
                Command16.Text = "Summary Debit Notes to be Issued"
                Command18.Text = "Calculate Lump sum"
                Command2.Text = "Automatic Debit Notes"
                Command23.Text = "Debit Notes"
                Command24.Text = "Enter Budget Items Flat Rate"
                Command3.Text = "Calculate FORFAIT Single Project"
                Command4.Text = "Edit Issued DN"
                Command5.Text = "Ins. Budget Items Fixed Fee"
                Command6.Text = "Calculate Fixed Odds Budget"
                Command7.Text = "Calculate Fixed Odds Budget Proj."
                Command8.Text = "Enter Debit Note Project"
                Command9.Text = "Calculating Odds NGO"


                Label21.Text = "Manage Debit Notes"
                Label8.Text = "Project"

            Case "ES"
                _SSTab1_TabPage0.Text = "Datos Básicos"
                _SSTab1_TabPage1.Text = "Procesa"
                _SSTab1_TabPage2.Text = "Imprime"
                Command1.Text = "DN. de Recuperación Gastsos"
                Command11.Text = "DN Publicado"
                Command12.Text = "DN no entró"
                Command13.Text = "Resumen DN"
                Command14.Text = "Res.Notas de Débito"
                Command15.Text = "Proyecto Emisión ND"
                Command16.Text = "Riep.DN sea emitido"
                Command18.Text = "Calcula suma global"
                Command2.Text = "Notas de Débito Automático"
                Command23.Text = "Notas de Débito"
                Command24.Text = "Ingrese de elementos del presupuesto"
                Command3.Text = "Calcular FORFAIT Individual Proyecto"
                Command4.Text = "Enmendar Issuingd ND"
                Command5.Text = "En s. Tarifa fija de presupuestarios"
                Command6.Text = "Calcular Fixed Odds Presupuesto"
                Command7.Text = "Calcular Fixed Odds Presupuesto Proy."
                Command8.Text = "Entrar Nota Débito Proyecto"
                Command9.Text = "Cálculo de Probabilidades Ong"

                Label21.Text = "Administrar Notas de Deuda"
                Label8.Text = "Proyecto"

            Case "PO"
                _SSTab1_TabPage0.Text = "Dados básicos"
                _SSTab1_TabPage1.Text = "Processa"
                _SSTab1_TabPage2.Text = "Impressões"
                Command1.Text = "N/D. por Rip. Despesas"
                Command11.Text = "ND Emitido"
                Command12.Text = "ND por Issue"
                Command13.Text = "Resumo ND"
                Command14.Text = "Res. ND Emitido"
                Command15.Text = "Emissão ND Projeto"
                Command16.Text = "Riep.Nd ser emitido"
                Command18.Text = "Pacote Calcula"
                Command2.Text = "Registro Notas automático"
                Command23.Text = "Notas de debito"
                Command24.Text = "Insira  itens do orçamento"
                Command3.Text = "Calcula Único Projeto Package"
                Command4.Text = "Correção ND Emitido"
                Command5.Text = "Ins. Taxa fixa de orçamento"
                Command6.Text = "Calcular probabilidades fixas Orçamento"
                Command7.Text = "Calcular probabilidades fixas Orçamento Prog."
                Command8.Text = "Inserção manual Nota de Débito Projeto"
                Command9.Text = "Calculando Odds Ong"

                Label21.Text = "Gestão Notas da Dívida"
                Label8.Text = "Projeto"

            Case "FR"
                _SSTab1_TabPage0.Text = "Données de base"
                _SSTab1_TabPage1.Text = "Élaborer"
                _SSTab1_TabPage2.Text = "Affiches"
                Command1.Text = "N/A. par frais"
                Command11.Text = "ND Publié"
                Command12.Text = "Nd par émission"
                Command13.Text = "Résumé ND"
                Command14.Text = "Rés. ND Publié"
                Command15.Text = "Emission ND"
                Command16.Text = "Rés.Nd être publié"
                Command18.Text = "Forfait calcule"
                Command2.Text = "Enregistrement automatique Note"
                Command23.Text = "Note de débit"
                Command24.Text = "Entrez  les éléments budgétaires"
                Command3.Text = "Calcule FORFAIT projet unique"
                Command4.Text = "Correction ND Délivré"
                Command5.Text = "Ins. Éléments budgétaires Frais fixes"
                Command6.Text = "Calculer fixe Budget Odds"
                Command7.Text = "Calculer fixe Budget Prog chances."
                Command8.Text = "Saisie Manuel note de débit Projet"
                Command9.Text = "Calcul chances Ong"

                Label21.Text = "Gestion de la dette"
                Label8.Text = "Projet"
            Case Else
                _SSTab1_TabPage0.Text = "Dati di Base"
                _SSTab1_TabPage1.Text = "Elaborazioni"
                _SSTab1_TabPage2.Text = "Stampe"
                Command1.Text = "N.D. da Rip.Spese"
                Command11.Text = "ND Emesse"
                Command12.Text = "ND da Emettere"
                Command13.Text = "Riepilogo ND"
                Command14.Text = "Riep. ND Emesse"
                Command15.Text = "Emissione ND Progetto"
                Command16.Text = "Riep.Nd da emettere"
                Command18.Text = "Calcola Forfait"
                Command2.Text = "Registrazione Automatica Note"
                Command23.Text = "Note Debito"
                Command24.Text = "Ins. Budget Items Forfait"
                Command3.Text = "Calcola Forfait Singolo Progetto"
                Command4.Text = "Correzione ND Emesse"
                Command5.Text = "Ins. Budget Items Quota Fissa"
                Command6.Text = "Calcola Quote Fisse Budget"
                Command7.Text = "Calcola Quote Fisse Budget Prog."
                Command8.Text = "Inserimento Manuale Nota di Debito Progetto"
                Command9.Text = "Calcolo Quote Ong"

                Label21.Text = "Gestione Note Debito"
                Label8.Text = "Progetto"
        End Select
    End Sub
End Class
