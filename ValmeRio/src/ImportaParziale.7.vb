' Code-behind for the partial-import form: it sets the captions of buttons, labels and tab pages
' for the client's language, and it handles keyboard shortcuts on the DataGrid1 grid. Each
' shortcut runs one UPDATE over every row of a per-machine table, named TempNomiBudget followed by
' NomePc. The shortcuts set or clear the Sel and ImpCambi flags, then call Ridimensiona so the
' grid shows the new values. Grid data errors are suppressed, and ButtonKind_Click passes straight
' to ImportaParametriCambi.
Imports System.Data.OleDb

Partial Class ImportaParziale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are declared WithEvents so that event handlers can be bound to them through
    ''' Handles clauses.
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
    ''' Chooses captions from Id_LinguaClient using several Select Case blocks in a row. "EN", "ES",
    ''' "PO" and "FR" each get their own text, and any other value falls through to the Italian Case
    ''' Else. Because the blocks run in order, a later block wins over an earlier one. For example,
    ''' with "EN" Command10 is first set to "Budgets" and then to "Budget", so the form shows
    ''' "Budget".
    ''' </summary>
    Private Sub TraduciFormImportaParziale()


        ' If one caption assignment raises an error, execution moves on to the next line, so the
        ' rest of the captions are still applied.
        On Error Resume Next

        ' Button2 and Command8 get the same text in every language.
        Select Case Id_LinguaClient
            Case "EN"
                Me.Button1.Text = "Close periods"
                Me.Command1.Text = "Planning"
                Me.Command10.Text = "Budgets"
                Me.Command11.Text = "Basic Tables"
                Me.Command2.Text = "Projects"
                Me.Command3.Text = "Book-Keeping"
                Me.Command5.Text = "Currencies"
                Me.Command6.Text = "Budget Lines"
                Me.Command7.Text = "Countries / Towns"
                Me.Button2.Text = "Deb/Creditors"
                Me.Command8.Text = "Deb/Creditors"
                Me.Command9.Text = "All"
                Me.Label21.Text = "Import"
                Me.Label51.Text = "Projects - Loco is Prevalent"
            Case "ES"
                Me.Button1.Text = "Balance Serrado"
                Me.Command1.Text = "Planificación"
                Me.Command10.Text = "Presupuestos"
                Me.Command11.Text = "Tablas Básicas"
                Me.Command2.Text = "Proyectos"
                Me.Command3.Text = "Escrituração"
                Me.Command5.Text = "Monedas"
                Me.Command6.Text = "Líneas Presupuestarias"
                Me.Command7.Text = "Países / Pueblos"
                Me.Button2.Text = "Deu/Acreedore"
                Me.Command8.Text = "Deu/Acreedore"
                Me.Command9.Text = "Todo"
                Me.Label21.Text = "Importación"
                Me.Label51.Text = "Datos del proyecto: Local prevalece"
            Case "PO"
                Me.Button1.Text = "Balanço Encerr."
                Me.Command1.Text = "Previsão"
                Me.Command10.Text = "Orçamentos"
                Me.Command11.Text = "Tabelas básicas"
                Me.Command2.Text = "Projetos"
                Me.Command3.Text = "Teneduría de libros"
                Me.Command5.Text = "Moedas"
                Me.Command6.Text = "Contas"
                Me.Command7.Text = "Países/cidades"
                Me.Button2.Text = "Cre/Devedores"
                Me.Command8.Text = "Cre/Devedores"
                Me.Command9.Text = "Todos"
                Me.Label21.Text = "Importação"
                Me.Label51.Text = "Dados do Projeto - Loco prevalece"
            Case "FR"
                Me.Button1.Text = "Bilan Fermé"
                Me.Command1.Text = "Planification"
                Me.Command10.Text = "Budgets"
                Me.Command11.Text = "Tables de base"
                Me.Command2.Text = "Projets"
                Me.Command3.Text = "Tenue de livre compte"
                Me.Command5.Text = "Devises"
                Me.Command6.Text = "Comptes"
                Me.Command7.Text = "Pays / Villes"
                Me.Button2.Text = "Déb/Créanciers"
                Me.Command8.Text = "Déb/Créanciers"
                Me.Command9.Text = "Tous"
                Me.Label21.Text = "Importation"
                Me.Label51.Text = "Project - Loco as Prevalent"
            Case Else
                Me.Button1.Text = "Bilanci Chiusi"
                Me.Command1.Text = "Previsionali"
                Me.Command10.Text = "Budgets"
                Me.Command11.Text = "Tabelle di base"
                Me.Command2.Text = "Progetti"
                Me.Command3.Text = "Contabilità"
                Me.Command5.Text = "Valute"
                Me.Command6.Text = "Conti"
                Me.Command7.Text = "Stati / Comuni"
                Me.Button2.Text = "Anagrafica"
                Me.Command8.Text = "Anagrafica"
                Me.Command9.Text = "Tutto"
                Me.Label21.Text = "Importa"
                Me.Label51.Text = "Dati Progetti - Prevale Loco"
        End Select

        ' ButtonRates is localized in its own block, with the same language codes and the same
        ' Italian default as the block above.
        Select Case Id_LinguaClient
            Case "EN"
                Me.ButtonRates.Text = "Import Fixed Rates"
            Case "ES"
                Me.ButtonRates.Text = "Importar Tarifas Fijas"
            Case "PO"
                Me.ButtonRates.Text = "Importar taxas fixas"
            Case "FR"
                Me.ButtonRates.Text = "Importer des taux fixes"
            Case Else
                Me.ButtonRates.Text = "Importa Tassi Fissi"
        End Select


        '' TAB POPUP
        Select Case Id_LinguaClient

            ' Names the popup tab pages: budget, fixed rate in another currency, and fixed rate to
            ' euro.
            Case "EN"

                Me.TabPage1.Text = "Budget"
                Me.TabPage2.Text = "Fixed Rate"
                Me.TabPage3.Text = "Fixed Rate To Euro"
            Case "ES"
                Me.TabPage1.Text = "Presupuesto"
                Me.TabPage2.Text = "Tasa fija en otra moneda"
                Me.TabPage3.Text = "Tipo fijo en euros"
            Case "PO"
                Me.TabPage1.Text = "Orçamento"
                Me.TabPage2.Text = "Taxa fixa en  moeda"
                Me.TabPage3.Text = "Taxa Fixa em Euro"
            Case "FR"
                Me.TabPage1.Text = "Budget"
                Me.TabPage2.Text = "Taux fixe en devises "
                Me.TabPage3.Text = "Taux fixe en euros"
            Case Else
                Me.TabPage1.Text = "Budget"
                Me.TabPage2.Text = "Tasso Fisso Altra Valuta"
                Me.TabPage3.Text = "Tasso Fisso Euro"
        End Select

        ' TabPage4 and Button4, Button5 and Button7 in the block below all share one "exchange
        ' rate parameters" caption per language.
        Select Case Id_LinguaClient
            Case "EN"
                Me.TabPage4.Text = "Exchange Rate Parameters to apply to Projects"
            Case "ES"
                Me.TabPage4.Text = "Parámetros de tipo de cambio para aplicar a los proyectos"
            Case "PO"
                Me.TabPage4.Text = "Parâmetros de Taxa de Câmbio a aplicar em Projetos"
            Case "FR"
                Me.TabPage4.Text = "Paramètres de taux de change à appliquer aux projets"
            Case Else
                Me.TabPage4.Text = "Importa i Parametri dei Tassi di Cambio da applicare ai Progetti"
        End Select


        ' This block runs last, so its Command10 caption replaces the one set in the first block.
        Select Case Id_LinguaClient
            Case "EN"
                Me.Button4.Text = "Import Exchange Rate Parameters to apply to Projects"
                Me.Button5.Text = "Import Exchange Rate Parameters to apply to Projects"
                Me.Button7.Text = "Import Exchange Rate Parameters to apply to Projects"
                Me.Command10.Text = "Budget"
                Me.Button3.Text = "Import Exchange Rates"
                Me.Button6.Text = "Import Fixed Exchange Rates to Euros"
            Case "ES"
                Me.Button4.Text = "Parámetros de tipo de cambio para aplicar a los proyectos"
                Me.Button5.Text = "Parámetros de tipo de cambio para aplicar a los proyectos"
                Me.Button7.Text = "Parámetros de tipo de cambio para aplicar a los proyectos"
                Me.Command10.Text = "Presupuesto"

                Me.Button3.Text = "Importación Tipos de cambio"
                Me.Button6.Text = "Importar tipos de cambio fijos a euros"

            Case "PO"
                Me.Button4.Text = "Parâmetros de Taxa de Câmbio a aplicar em Projetos"
                Me.Button5.Text = "Parâmetros de Taxa de Câmbio a aplicar em Projetos"
                Me.Button7.Text = "Parâmetros de Taxa de Câmbio a aplicar em Projetos"
                Me.Command10.Text = "Orçamento"
                Me.Button3.Text = "Importação Taxas de câmbio"
                Me.Button6.Text = "Importar taxas de câmbio fixas para euros"

            Case "FR"
                Me.Button4.Text = "Paramètres de taux de change à appliquer aux projets"
                Me.Button5.Text = "Paramètres de taux de change à appliquer aux projets"
                Me.Button7.Text = "Paramètres de taux de change à appliquer aux projets"
                Me.Command10.Text = "Budget"
                Me.Button3.Text = "Importation Taux de change"
                Me.Button6.Text = "Importer des taux de change fixes vers l'euro"

            Case Else
                Me.Button4.Text = "Importa i Parametri dei Tassi di Cambio da applicare ai Progetti"
                Me.Button5.Text = "Importa i Parametri dei Tassi di Cambio da applicare ai Progetti"
                Me.Button7.Text = "Importa i Parametri dei Tassi di Cambio da applicare ai Progetti"
                Me.Command10.Text = "Budget"
                Me.Button3.Text = "Importa Tassi di Cambio"
                Me.Button6.Text = "Importa Cambi Fissi a Euro"

        End Select
    End Sub

    ''' <summary>
    ''' Ctrl+Z sets Sel to 1 and Ctrl+X sets it to 0. Ctrl+G sets ImpCambi from exchange-rate data
    ''' and Ctrl+H clears ImpCambi. None of these UPDATEs has a WHERE filter on selection, so each
    ''' one changes every row of this machine's table, not just the current grid row. Every branch
    ''' refreshes the grid and exits, so only one shortcut is handled per key release.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        ' Errors from the queries are silently skipped. The Ctrl+G path is the only one that
        ' checks Err and reports a failure.
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' Returns before running any SQL when IsNt gives True for the grid's row count.
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If e.KeyCode = Keys.Z And e.Control Then
            sql = "Update TempNomiBudget" & NomePc & " set Sel =1 "
            cn.Execute(sql)
            Call Ridimensiona()
            Exit Sub
        End If
        If e.KeyCode = Keys.X And e.Control Then
            sql = "Update TempNomiBudget" & NomePc & " set Sel =0 "
            cn.Execute(sql)
            Call Ridimensiona()
            Exit Sub
        End If
        ' A two-step update. First every row gets ImpCambi = 1. Then the flag is cleared for rows
        ' whose ID has no IdProgetto match in either CambiFissi or CambiDiretti of the
        ' NomeDbSynchro database. Example: for IDs 5 and 7, where 5 has a CambiFissi row and 7 has
        ' no row in either table, 5 keeps 1 and 7 goes back to 0.
        If e.KeyCode = Keys.G And e.Control Then
            sql = "Update TempNomiBudget" & NomePc & " set ImpCambi =1 "
            cn.Execute(sql)
            ' The subqueries refer to the outer table by its three-part name built from Nome_Db.
            ' That name must point to the same table the UPDATE targets, or the correlation will
            ' not match the rows being updated.
            sql = "update TempNomiBudget" & NomePc & " set ImpCambi= 0"
            sql = sql & vbCrLf & " WHERE NOT EXISTS (SELECT IdProgetto FROM " & NomeDbSynchro & ".dbo.CambiFissi WHERE IdProgetto = " & Nome_Db & ".dbo.TempNomiBudget" & NomePc & ".ID)"
            sql = sql & vbCrLf & " AND NOT EXISTS (SELECT IdProgetto FROM " & NomeDbSynchro & ".dbo.CambiDiretti WHERE IdProgetto = " & Nome_Db & ".dbo.TempNomiBudget" & NomePc & ".ID)"
            ' Clears any error left from the earlier statements, so the check below only reacts to
            ' a failure of the conditional update.
            Err.Clear()
            cn.Execute(sql)
            ' If the conditional update fails, every row would still hold the 1 set by the first
            ' step. Resetting the whole table to 0 prevents rows from staying flagged without the
            ' exchange-rate check.
            If Err.Number <> 0 Then
                MsgBox(Err.Description, MsgBoxStyle.Exclamation)
                sql = "Update TempNomiBudget" & NomePc & " set ImpCambi =0 "
                cn.Execute(sql)
            End If
            Call Ridimensiona()
            Exit Sub
        End If
        If e.KeyCode = Keys.H And e.Control Then
            sql = "Update TempNomiBudget" & NomePc & " set ImpCambi =0 "
            cn.Execute(sql)
            Call Ridimensiona()
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Setting ThrowException to False stops the grid from raising a cell formatting or parsing
    ''' error as an exception.
    ''' </summary>
    Private Sub DataGrid1_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        Dim s As String
        s = e.ToString
        e.ThrowException = False
    End Sub


    ''' <summary>
    ''' Only delegates to ImportaParametriCambi; this handler has no Handles clause.
    ''' </summary>
    Private Sub ButtonKind_Click(sender As Object, e As EventArgs)
        ImportaParametriCambi()
    End Sub
End Class
