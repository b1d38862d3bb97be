' Partial code of the import form: it captions the form's buttons, labels and tab pages for the
' client language, and it handles mouse and key events on two project grids. A click on a Sel or
' FieldPrev cell writes the negated result of ControllaCheckCell into a temporary table whose name
' is TempNomiBudget followed by ApriDbSede.NomePc. For FieldPrev it also writes to the progetti
' table of the NomeDbSynchro database, and then it reloads the view. Both click handlers store the
' scroll row, the current row and the source grid in shared fields before they write. Keys on
' DataGrid1 reset row heights or set Sel on every row of the temporary table.
Imports System.Windows
Imports System

Imports Microsoft.VisualBasic

Partial Class ImportaParziale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that handlers can be bound to them with Handles clauses; their
    ''' captions are set in TraduciForm.
    ''' </summary>
    Public WithEvents Command11 As System.Windows.Forms.Button
    Public WithEvents Command10 As System.Windows.Forms.Button
    Public WithEvents Command9 As System.Windows.Forms.Button
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Label21 As System.Windows.Forms.Label

    ''' <summary>
    ''' Picks captions by Id_LinguaClient: EN, ES, PO and FR each have a branch, and any other code,
    ''' including an empty one, falls to the Italian texts in Case Else. Several Select blocks run
    ''' in turn on the same code, so a control that is set in more than one block keeps the text of
    ''' the last block that sets it.
    ''' </summary>
    Private Sub TraduciForm()
        ' Under Resume Next a failed assignment passes on to the next line, so one control that
        ' cannot be set does not stop the remaining captions from being applied.
        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN"
                Button1.Text = "Group Deb."
                Command1.Text = "Planning"
                Command10.Text = "Budgets"
                Command11.Text = "Basic Tables"
                Command2.Text = "Projects"
                Command3.Text = "Book-Keeping"

                Command5.Text = "Currencies"
                Command6.Text = "Budget Lines"
                Command7.Text = "Countries / Towns"
                Command8.Text = "Deb/Creditor"
                Command9.Text = "All"

                Label21.Text = "Import"
                Label51.Text = "Project Dates - Loco prevails"


            Case "ES"
                Button1.Text = "Grupo Deb/Acreedores"
                Command1.Text = "Planificación"
                Command10.Text = "Presupuestos"
                Command11.Text = "Tablas Básicas"
                Command2.Text = "Proyectos"
                Command3.Text = "Teneduría de libros"

                Command5.Text = "Monedas"
                Command6.Text = "Líneas Presupuestarias"
                Command7.Text = "Países / Pueblos"
                Command8.Text = "Deu/Acreedore"
                Command9.Text = "Todo"

                Label21.Text = "Importación"
                Label51.Text = "Fechas del proyecto - país prevalece"

            Case "PO"
                Button1.Text = "Grupo Cre/Devedores"
                Command1.Text = "Previsão"
                Command10.Text = "Orçamentos"
                Command11.Text = "Tabelas básicas"
                Command2.Text = "Projetos"
                Command3.Text = "Escrituração"
                Command5.Text = "Moedas"
                Command6.Text = "Contas"
                Command7.Text = "Países/cidades"
                Command8.Text = "Cre/Devedores"
                Command9.Text = "Todos"

                Label21.Text = "Importação"
                Label51.Text = "Datas do Projeto - Local prevalece"

            Case "FR"
                Button1.Text = "Groupe Deb."
                Command1.Text = "Planification"
                Command10.Text = "Budgets"
                Command11.Text = "Tables de base"
                Command2.Text = "Projets"
                Command3.Text = "Tenue de livre compte"

                Command5.Text = "Devises"
                Command6.Text = "Comptes"
                Command7.Text = "Pays / Villes"
                Command8.Text = "Déb/Créanciers"
                Command9.Text = "Tous"

                Label21.Text = "Importation"
                Label51.Text = "Dates du projet - Locales l'emporte"

            Case Else
                Button1.Text = "Raggruppa Deb."
                Command1.Text = "Previsionali"
                Command10.Text = "Budgets"
                Command11.Text = "Tabelle di base"
                Command2.Text = "Progetti"
                Command3.Text = "Contabilità"

                Command5.Text = "Valute"

                Command6.Text = "Conti"
                Command7.Text = "Stati / Comuni"
                Command8.Text = "Anagrafica"
                Command9.Text = "Tutto"

                Label21.Text = "Importa"
                Label51.Text = "Date Progetti - Prevale Loco"
        End Select

        Select Case Id_LinguaClient
            Case "EN"
                ButtonKind.Text = "Import Exchange Rates Application Parameters"
                ButtonRates.Text = "Import Fixed Rates"
            Case "ES"
                ButtonKind.Text = "Parámetros Aplicación del tipo de cambio"
                ButtonRates.Text = "Importar Tarifas Fijas"
            Case "PO"
                ButtonKind.Text = "Parâmetros de Aplicação da Taxa de Câmbio"
                ButtonRates.Text = "Importar taxas fixas"
            Case "FR"
                ButtonKind.Text = "Paramètres d'application du taux de change"
                ButtonRates.Text = "Importer des taux fixes"
            Case Else
                ButtonKind.Text = "Parametri Applicazione Tassi Cambio"
                ButtonRates.Text = "Importa Tassi Fissi"
        End Select

        Select Case Id_LinguaClient
            Case "EN"
                TabPage1.Text = "Budget"
                TabPage2.Text = "Fixed Rate"
                TabPage3.Text = "Fixed Rate To Euro"
            Case "ES"
                TabPage1.Text = "Presupuesto"
                TabPage2.Text = "Tasa fija en otra moneda "
                TabPage3.Text = "Tipo fijo en Euro"
            Case "PO"
                TabPage1.Text = "Orçamento"
                TabPage2.Text = "Taxa fixa em moeda"
                TabPage3.Text = "Taxa Fixa em Euro"
            Case "FR"
                TabPage1.Text = "Budget"
                TabPage2.Text = "Taux fixe en devises "
                TabPage3.Text = "Taux fixe en Euro"
            Case Else
                TabPage1.Text = "Budget"
                TabPage2.Text = "Tasso Fisso Altra Valuta"
                TabPage3.Text = "Tasso Fisso Euro"
        End Select


        Select Case Id_LinguaClient
            Case "EN"
                TabPage4.Text = "Exchange Rate Parameters to apply to Projects"
            Case "ES"
                TabPage4.Text = "Parámetros de tipo de cambio para aplicar a los proyectos"
            Case "PO"
                TabPage4.Text = "Parâmetros de Taxa de Câmbio a aplicar em Projetos"
            Case "FR"
                TabPage4.Text = "Paramètres de taux de change à appliquer aux projets"
            Case Else
                TabPage4.Text = "Importa i Parametri dei Tassi di Cambio da applicare ai Progetti"
        End Select


        ' This block sets ButtonKind a second time, so this text replaces the one set in the block
        ' above and is the one the button shows.
        Select Case Id_LinguaClient
            Case "EN"
                ButtonKind.Text = "Import Exchange Rate Parameters to apply to Projects"
            Case "ES"
                ButtonKind.Text = "Parámetros de tipo de cambio para aplicar a los proyectos"
            Case "PO"
                ButtonKind.Text = "Parâmetros de Taxa de Câmbio a aplicar em Projetos"
            Case "FR"
                ButtonKind.Text = "Paramètres de taux de change à appliquer aux projets"
            Case Else
                ButtonKind.Text = "Importa i Parametri dei Tassi di Cambio da applicare ai Progetti"
        End Select

        Select Case Id_LinguaClient
            Case "EN"

                Button5.Text = "Import Exchange Rate Parameters to apply to Projects"
                Button7.Text = "Import Exchange Rate Parameters to apply to Projects"
                ' Command10 was already set in the first block; this later value wins, so under
                ' every language it shows the singular form (Budget, Presupuesto, Orçamento)
                ' instead of the plural one.
                Command10.Text = "Budget"
                Button3.Text = "Import Exchange Rates"
                Button6.Text = "Import Fixed Exchange Rates to Euro"
            Case "ES"
                Button5.Text = "Parámetros de tipo de cambio para aplicar a los proyectos"
                Button7.Text = "Parámetros de tipo de cambio para aplicar a los proyectos"
                Command10.Text = "Presupuesto"
                Button3.Text = "Importación Tipos de cambio"
                Button6.Text = "Importar tipos de cambio fijos a Euro"
            Case "PO"
                Button5.Text = "Parâmetros de Taxa de Câmbio a aplicar em Projetos"
                Button7.Text = "Parâmetros de Taxa de Câmbio a aplicar em Projetos"
                Command10.Text = "Orçamento"
                Button3.Text = "Importação Taxas de câmbio"
                Button6.Text = "Importar taxas de câmbio fixas para Euro"
            Case "FR"
                Button5.Text = "Paramètres de taux de change à appliquer aux projets"
                Button7.Text = "Paramètres de taux de change à appliquer aux projets"
                Command10.Text = "Budget"
                Button3.Text = "Importation Taux de change"
                Button6.Text = "Importer des taux de change fixes vers l'euro"
            Case Else
                Button5.Text = "Importa i Parametri dei Tassi di Cambio da applicare ai Progetti"
                Button7.Text = "Importa i Parametri dei Tassi di Cambio da applicare ai Progetti"
                Command10.Text = "Budget"
                Button3.Text = "Importa Tassi di Cambio"
                Button6.Text = "Importa Cambi Fissi a Euro"
        End Select

    End Sub
    ''' <summary>
    ''' Handles clicks on DataGridP, which this handler refreshes with RidimensionaTab4. Only the
    ''' five listed column names get past the filter. For ImpIdWhat, ImpCambi and FieldPrevHQ, the
    ''' handler records the position and refreshes but writes to no table.
    ''' </summary>
    Private Sub DataGridP_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridP.CellMouseClick
        ' Under Resume Next, a failed SQL command or a missing cell does not stop the handler, and
        ' the later statements, including the refresh, still run.
        On Error Resume Next
        If DataGridP Is Nothing Then Exit Sub
        If IsNt(DataGridP.Rows.Count) Then Exit Sub
        ' A click on a header cell toggles nothing.
        If e.RowIndex < 0 Then Exit Sub
        ' Cases with an empty body let the column through; Case Else leaves for every other
        ' column.
        Select Case DataGridP.Columns(e.ColumnIndex).Name
            Case "ImpIdWhat", "ImpCambi"
            Case "FieldPrev", "FieldPrevHQ", "Sel"
            Case Else
                Exit Sub
        End Select
        Dim Ctrl As Integer
        Ctrl = ControllaCheckCell(DataGridP, e.ColumnIndex)
        ' The value written is the negation of ControllaCheckCell's result: a return of -1 writes
        ' 1, and a return of 0 writes 0.
        Ctrl = Ctrl * -1
        ' These are recorded after the check state is read and before the updates. Both grid
        ' handlers write the same two fields, and PosDaGrid names the grid they come from.
        PosStart1 = DataGridP.FirstDisplayedScrollingRowIndex
        ' If no row is current, this line fails, and under Resume Next PosDgv1 keeps whatever
        ' value it held before.
        PosDgv1 = DataGridP.CurrentRow.Index
        PosDaGrid = DataGridP

        If DataGridP.Columns(e.ColumnIndex).Name = "Sel" Then
            ' Sel is written only to the temporary table, and the row is matched on the grid's ID
            ' cell.
            sql = "update TempNomiBudget" & ApriDbSede.NomePc & " set Sel = " & Ctrl
            sql = sql & vbCrLf & " where  Id=" & DataGridP.Rows(DataGridP.CurrentRow.Index).Cells("ID").Value
            cn.Execute(sql)
        End If

        If DataGridP.Columns(e.ColumnIndex).Name = "FieldPrev" Then

            ' The column name is concatenated into the statement, and inside this If it can only
            ' be FieldPrev. Here the row is matched on IDAutonumber, while the update below
            ' matches on ID.
            sql = "update TempNomiBudget" & ApriDbSede.NomePc & " set " & DataGridP.Columns(e.ColumnIndex).Name & " = " & Ctrl
            sql = sql & vbCrLf & " where  IDAutonumber=" & DataGridP.Rows(DataGridP.CurrentRow.Index).Cells("IDAutonumber").Value
            cn.Execute(sql)


            ' The same value also goes to progetti in the NomeDbSynchro database, so the choice is
            ' kept outside the temporary table as well; that row is found through the grid's ID
            ' cell.
            sql = "UPDATE " & NomeDbSynchro & ".dbo.progetti SET FieldPrev = " & Ctrl
            sql = sql & vbCrLf & " where  ID=" & DataGridP.Rows(DataGridP.CurrentRow.Index).Cells("ID").Value
            cn.Execute(sql)

        End If
        ' Runs after the updates, so the reloaded grid reflects the values just written.
        RidimensionaTab4()


    End Sub

    ''' <summary>
    ''' Setting ThrowException to False stops the grid from raising the data error, so a bad cell
    ''' value does not interrupt the user.
    ''' </summary>
    Private Sub DataGridP_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridP.DataError
        Dim k As String

        k = e.ToString

        e.ThrowException = False
    End Sub
    ''' <summary>
    ''' Applies the same column filter and the same writes as the DataGridP handler, but to
    ''' DataGrid1. PosDaGrid then names DataGrid1, and the handler ends with Ridimensiona instead of
    ''' RidimensionaTab4.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' A click on a header cell toggles nothing.
        If e.RowIndex < 0 Then Exit Sub
        Select Case DataGrid1.Columns(e.ColumnIndex).Name
            Case "ImpIdWhat", "ImpCambi"
            Case "FieldPrev", "FieldPrevHQ", "Sel"
            Case Else
                Exit Sub
        End Select
        Dim Ctrl As Integer
        Ctrl = ControllaCheckCell(DataGrid1, e.ColumnIndex)
        Ctrl = Ctrl * -1
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        PosDaGrid = DataGrid1

        If DataGrid1.Columns(e.ColumnIndex).Name = "Sel" Then
            sql = "update TempNomiBudget" & ApriDbSede.NomePc & " set Sel = " & Ctrl
            sql = sql & vbCrLf & " where  Id=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value
            cn.Execute(sql)
        End If

        If DataGrid1.Columns(e.ColumnIndex).Name = "FieldPrev" Then

            sql = "update TempNomiBudget" & ApriDbSede.NomePc & " set " & DataGrid1.Columns(e.ColumnIndex).Name & " = " & Ctrl
            sql = sql & vbCrLf & " where  IDAutonumber=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IDAutonumber").Value
            cn.Execute(sql)


            sql = "UPDATE " & NomeDbSynchro & ".dbo.progetti SET FieldPrev = " & Ctrl
            sql = sql & vbCrLf & " where  ID=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value
            cn.Execute(sql)

        End If
        Ridimensiona()


    End Sub
    ''' <summary>
    ''' As with DataGridP, the data error is suppressed instead of thrown.
    ''' </summary>
    Private Sub DataGrid1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        Dim k As String

        k = e.ToString

        e.ThrowException = False
    End Sub
    ''' <summary>
    ''' Keyboard shortcuts for DataGrid1: F12 resets row heights, and Ctrl+Z and Ctrl+X set Sel to 1
    ''' or 0 and then reload the grid.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub


        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        If e.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If
        '''''''''''''''''''''''seleziona tutto
        If e.KeyCode = Keys.Z And e.Control Then
            ' The statement has no where clause, so it marks every row of the temporary table, not
            ' only the rows the grid shows.
            sql = "Update TempNomiBudget" & ApriDbSede.NomePc & " set Sel =1 "
            cn.Execute(sql)
            ' Reloads so that the grid shows the new Sel values.
            Ridimensiona()
        End If

        '''''''''''''''''''''''deseleziona tutto
        If e.KeyCode = Keys.X And e.Control Then
            ' Also an unfiltered update, so it clears Sel on every row of the temporary table.
            sql = "Update TempNomiBudget" & ApriDbSede.NomePc & " set Sel =0 "
            cn.Execute(sql)
            Ridimensiona()

        End If

    End Sub

    ''' <summary>
    ''' The button's caption announces the import of exchange-rate parameters for projects. The
    ''' click runs ImportaParametriCambi first and Ridimensiona second, so the reload comes after
    ''' the import.
    ''' </summary>
    Private Sub ButtonKind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonKind.Click

        ImportaParametriCambi()



        Ridimensiona()


    End Sub

End Class
