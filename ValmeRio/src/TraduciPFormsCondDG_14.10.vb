' Sets the column header captions of DataGrid1 on five forms to match the language code in
' Id_LinguaClient. Each Sub works on its own: it first asks TreatForms.IsLd whether its form is
' loaded and returns at once if not, so it must run after the form and its grid columns exist for
' the captions to take effect. A Select Case on the code picks English, Spanish, Portuguese or
' French captions, and any other code falls to Case Else, which writes the Italian ones. Each Sub
' runs under On Error Resume Next, so a header write that fails is skipped and the rest still run.
Imports System.Data.OleDb
Partial Module TraduciPFormsCondDG_14


    ''' <summary>
    ''' Renames the first six columns, indexes 0 to 5, of the FattureAnticipo1 grid. Each branch
    ''' writes the same six indexes in the same order: index 0 is the name, index 3 the due date and
    ''' index 4 the amount. The grid's column order must therefore stay fixed for every language.
    ''' </summary>
    Public Sub TraduciFormDataGrid_FattureAnticipo1()
        ' Turns off error trapping for the whole Sub. If DataGrid1 has only four columns, the
        ' writes to Columns(4) and Columns(5) raise errors that are passed over. The first four
        ' headers still change, and the caller gets no sign of the miss.
        On Error Resume Next
        ' The form is named by a string here. When IsLd returns False for it, the Sub leaves
        ' without touching the grid, so nothing fails when the form is closed.
        If TreatForms.IsLd("FattureAnticipo1") = False Then Exit Sub
        ' Only the exact codes EN, ES, PO and FR get their own captions. Any other value of
        ' Id_LinguaClient lands in Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                FattureAnticipo1.DataGrid1.Columns(0).HeaderText = "Name"
                FattureAnticipo1.DataGrid1.Columns(1).HeaderText = "Inv. Nr."
                FattureAnticipo1.DataGrid1.Columns(2).HeaderText = "I. Date"
                FattureAnticipo1.DataGrid1.Columns(3).HeaderText = "Due Date"
                FattureAnticipo1.DataGrid1.Columns(4).HeaderText = "Amount"
                FattureAnticipo1.DataGrid1.Columns(5).HeaderText = "Issue"
            Case "ES"
                FattureAnticipo1.DataGrid1.Columns(0).HeaderText = "Nombre"
                FattureAnticipo1.DataGrid1.Columns(1).HeaderText = "N Factura"
                FattureAnticipo1.DataGrid1.Columns(2).HeaderText = "E. Fecha"
                FattureAnticipo1.DataGrid1.Columns(3).HeaderText = "Fecha límite"
                FattureAnticipo1.DataGrid1.Columns(4).HeaderText = "Importe"
                FattureAnticipo1.DataGrid1.Columns(5).HeaderText = "Edición"
            Case "PO"
                FattureAnticipo1.DataGrid1.Columns(0).HeaderText = "Nome"
                FattureAnticipo1.DataGrid1.Columns(1).HeaderText = "N Invoice"
                FattureAnticipo1.DataGrid1.Columns(2).HeaderText = "Data F."
                FattureAnticipo1.DataGrid1.Columns(3).HeaderText = "Expiração"
                FattureAnticipo1.DataGrid1.Columns(4).HeaderText = "Valor"
                FattureAnticipo1.DataGrid1.Columns(5).HeaderText = "Questão"
            Case "FR"
                FattureAnticipo1.DataGrid1.Columns(0).HeaderText = "Nom"
                FattureAnticipo1.DataGrid1.Columns(1).HeaderText = "N facture"
                FattureAnticipo1.DataGrid1.Columns(2).HeaderText = "F. Date"
                FattureAnticipo1.DataGrid1.Columns(3).HeaderText = "Date Limite"
                FattureAnticipo1.DataGrid1.Columns(4).HeaderText = "Montant"
                FattureAnticipo1.DataGrid1.Columns(5).HeaderText = "Question"
            ' This fallback writes the Italian captions, so they appear for any unrecognised
            ' language code. Column 0's caption here ends with a space, unlike the same header in
            ' the other branches.
            Case Else
                FattureAnticipo1.DataGrid1.Columns(0).HeaderText = "Nome "
                FattureAnticipo1.DataGrid1.Columns(1).HeaderText = "N.Fatt."
                FattureAnticipo1.DataGrid1.Columns(2).HeaderText = "Data F."
                FattureAnticipo1.DataGrid1.Columns(3).HeaderText = "Scadenza"
                FattureAnticipo1.DataGrid1.Columns(4).HeaderText = "Importo"
                FattureAnticipo1.DataGrid1.Columns(5).HeaderText = "Emetti"

        End Select

    End Sub
    ''' <summary>
    ''' Writes the headers of Find_error's grid at indexes 1 and 3 to 7. Indexes 0 and 2 are never
    ''' assigned, so they keep the caption the grid already had, whatever the language.
    ''' </summary>
    Public Sub TraduciFormDataGrid_Find_error()
        On Error Resume Next
        If TreatForms.IsLd("Find_error") = False Then Exit Sub
        Select Case Id_LinguaClient
            Case "EN"
                Find_error.DataGrid1.Columns(1).HeaderText = "Rec.Nr."
                Find_error.DataGrid1.Columns(3).HeaderText = "Branch"
                Find_error.DataGrid1.Columns(4).HeaderText = "Project"
                Find_error.DataGrid1.Columns(5).HeaderText = "Error"
                ' In the ES, PO, FR and default branches, columns 6 and 7 get the same word. Only
                ' this EN branch gives them different captions.
                Find_error.DataGrid1.Columns(6).HeaderText = "Curr"
                Find_error.DataGrid1.Columns(7).HeaderText = "Currency"
            Case "ES"
                Find_error.DataGrid1.Columns(1).HeaderText = "N reg."
                Find_error.DataGrid1.Columns(3).HeaderText = "Rama"
                Find_error.DataGrid1.Columns(4).HeaderText = "Proyecto"
                Find_error.DataGrid1.Columns(5).HeaderText = "Error"
                Find_error.DataGrid1.Columns(6).HeaderText = "Moneda"
                Find_error.DataGrid1.Columns(7).HeaderText = "Moneda"

            Case "PO"
                Find_error.DataGrid1.Columns(1).HeaderText = "N reg."
                Find_error.DataGrid1.Columns(3).HeaderText = "Filial"
                Find_error.DataGrid1.Columns(4).HeaderText = ""
                Find_error.DataGrid1.Columns(5).HeaderText = "Erro"
                Find_error.DataGrid1.Columns(6).HeaderText = "Moeda"
                Find_error.DataGrid1.Columns(7).HeaderText = "Moeda"

            Case "FR"
                Find_error.DataGrid1.Columns(1).HeaderText = "N reg."
                Find_error.DataGrid1.Columns(3).HeaderText = "Branche"
                Find_error.DataGrid1.Columns(4).HeaderText = ""
                Find_error.DataGrid1.Columns(5).HeaderText = "Erreur"
                Find_error.DataGrid1.Columns(6).HeaderText = "Monnaie"
                Find_error.DataGrid1.Columns(7).HeaderText = "Monnaie"

            ' Only this default branch also names column 8. With EN, ES, PO or FR, column 8 is
            ' left alone. If the Sub first ran under the default language and then under EN,
            ' column 8 would still read "C.Fix".
            Case Else
                Find_error.DataGrid1.Columns(1).HeaderText = "N.reg"
                Find_error.DataGrid1.Columns(3).HeaderText = "Sede"
                Find_error.DataGrid1.Columns(4).HeaderText = "Progetto"
                Find_error.DataGrid1.Columns(5).HeaderText = "Errore"
                Find_error.DataGrid1.Columns(6).HeaderText = "Valuta"
                Find_error.DataGrid1.Columns(7).HeaderText = "Valuta"
                Find_error.DataGrid1.Columns(8).HeaderText = "C.Fix"

        End Select

    End Sub

    ''' <summary>
    ''' Handles the badge variant of the error grid. It writes indexes 1 and 3 to 6 and never
    ''' touches 0 or 2. Columns 4 and 5 get the same error caption in every branch. VB identifiers
    ''' ignore case, so Find_error_badge below is the same object whatever its spelling.
    ''' </summary>
    Public Sub TraduciFormDataGrid_Find_error_Badge()
        On Error Resume Next
        If TreatForms.IsLd("Find_error_Badge") = False Then Exit Sub
        Select Case Id_LinguaClient
            Case "EN"
                Find_error_badge.DataGrid1.Columns(1).HeaderText = "Rec.Nr."
                Find_error_badge.DataGrid1.Columns(3).HeaderText = "Branch"
                Find_error_badge.DataGrid1.Columns(4).HeaderText = "Error"
                Find_error_badge.DataGrid1.Columns(5).HeaderText = "Error"
                Find_error_badge.DataGrid1.Columns(6).HeaderText = "Currency"

            Case "ES"
                Find_error_badge.DataGrid1.Columns(1).HeaderText = "N reg."
                Find_error_badge.DataGrid1.Columns(3).HeaderText = "Rama"
                Find_error_badge.DataGrid1.Columns(4).HeaderText = "Error"
                Find_error_badge.DataGrid1.Columns(5).HeaderText = "Error"
                Find_error_badge.DataGrid1.Columns(6).HeaderText = "Moneda"

            Case "PO"
                Find_error_badge.DataGrid1.Columns(1).HeaderText = "N reg."
                Find_error_badge.DataGrid1.Columns(3).HeaderText = "Filial"
                Find_error_badge.DataGrid1.Columns(4).HeaderText = "Erro"
                Find_error_badge.DataGrid1.Columns(5).HeaderText = "Erro"
                Find_error_badge.DataGrid1.Columns(6).HeaderText = "Moeda"

            Case "FR"
                Find_error_badge.DataGrid1.Columns(1).HeaderText = "N reg."
                Find_error_badge.DataGrid1.Columns(3).HeaderText = "Branche"
                Find_error_badge.DataGrid1.Columns(4).HeaderText = "Erreur"
                Find_error_badge.DataGrid1.Columns(5).HeaderText = "Erreur"
                Find_error_badge.DataGrid1.Columns(6).HeaderText = "Monnaie"

            Case Else
                Find_error_badge.DataGrid1.Columns(1).HeaderText = "N.reg"
                Find_error_badge.DataGrid1.Columns(3).HeaderText = "Sede"
                Find_error_badge.DataGrid1.Columns(4).HeaderText = "Errore"
                Find_error_badge.DataGrid1.Columns(5).HeaderText = "Errore"
                Find_error_badge.DataGrid1.Columns(6).HeaderText = "Valuta"

        End Select

    End Sub
    ''' <summary>
    ''' Sets only five headers of the budget grid: the four share columns at indexes 44 to 47 and
    ''' the total at index 5. Every other column keeps its existing caption. The grid needs at least
    ''' 48 columns. With, say, 40 columns, the writes to 44–47 fail silently, yet column 5 is still
    ''' renamed, because its write comes last and does not depend on them.
    ''' </summary>
    Public Sub TraduciFormDataGrid_gestione_budget()
        On Error Resume Next
        If TreatForms.IsLd("gestione_budget") = False Then Exit Sub
        Select Case Id_LinguaClient
            Case "EN"
                ' The runs of spaces inside these captions are part of the header text the grid
                ' shows. Keep them when editing a translation, so that all languages look alike.
                Gestione_budget.DataGrid1.Columns(44).HeaderText = "Quote   Others"
                Gestione_budget.DataGrid1.Columns(45).HeaderText = "Quote   Own"
                Gestione_budget.DataGrid1.Columns(46).HeaderText = "Other   Quote"
                Gestione_budget.DataGrid1.Columns(47).HeaderText = "Total   Rate"
                Gestione_budget.DataGrid1.Columns(5).HeaderText = "Bdg.Tot.   "

            Case "ES"
                Gestione_budget.DataGrid1.Columns(44).HeaderText = "Cita   Otros"
                Gestione_budget.DataGrid1.Columns(45).HeaderText = "Acciones   propias"
                Gestione_budget.DataGrid1.Columns(46).HeaderText = "Otros   comparten"
                Gestione_budget.DataGrid1.Columns(47).HeaderText = "Total   acciones"
                Gestione_budget.DataGrid1.Columns(5).HeaderText = "Bdg.Tot.   "

            Case "PO"
                Gestione_budget.DataGrid1.Columns(44).HeaderText = "Outros citar"
                Gestione_budget.DataGrid1.Columns(45).HeaderText = "Acções   próprias"
                Gestione_budget.DataGrid1.Columns(46).HeaderText = "Outros   partes"
                Gestione_budget.DataGrid1.Columns(47).HeaderText = "Total   ações"
                Gestione_budget.DataGrid1.Columns(5).HeaderText = "Bdg.Tot.   "

            Case "FR"
                Gestione_budget.DataGrid1.Columns(44).HeaderText = "Citer   Autres"
                Gestione_budget.DataGrid1.Columns(45).HeaderText = "Actions   propres"
                Gestione_budget.DataGrid1.Columns(46).HeaderText = "Autre   part"
                Gestione_budget.DataGrid1.Columns(47).HeaderText = "Total des  actions"
                Gestione_budget.DataGrid1.Columns(47).HeaderText = "Total des  actions"
                Gestione_budget.DataGrid1.Columns(5).HeaderText = "Bdg.Tot.   "

            ' Italian fallback for the share columns. Column 5 gets the same abbreviation as in
            ' every other branch but ends with two trailing spaces instead of three.
            Case Else
                Gestione_budget.DataGrid1.Columns(44).HeaderText = "Quota    Terzi"
                Gestione_budget.DataGrid1.Columns(45).HeaderText = "Quota    Ong"
                Gestione_budget.DataGrid1.Columns(46).HeaderText = "Quota    Altri"
                Gestione_budget.DataGrid1.Columns(47).HeaderText = "Quota    Totali"
                Gestione_budget.DataGrid1.Columns(5).HeaderText = "Bdg.Tot.  "

        End Select

    End Sub

    ''' <summary>
    ''' Applies the same five budget captions to the grid of the gestione_budgetVisualizza form.
    ''' Here column 5 is written with no trailing spaces. Because the two budget Subs hold the
    ''' captions separately, changing the column layout of one grid needs the matching edit in the
    ''' other Sub to keep their headers alike.
    ''' </summary>
    Public Sub TraduciFormDataGrid_gestione_budgetVisualizza()
        On Error Resume Next
        If TreatForms.IsLd("gestione_budgetVisualizza") = False Then Exit Sub
        Select Case Id_LinguaClient
            Case "EN"
                Gestione_budgetVisualizza.DataGrid1.Columns(44).HeaderText = "Quote   Others"
                Gestione_budgetVisualizza.DataGrid1.Columns(45).HeaderText = "Quote   Own"
                Gestione_budgetVisualizza.DataGrid1.Columns(46).HeaderText = "Other   Quote"
                Gestione_budgetVisualizza.DataGrid1.Columns(47).HeaderText = "Total   Rate"
                Gestione_budgetVisualizza.DataGrid1.Columns(5).HeaderText = "Bdg.Tot."

            Case "ES"
                Gestione_budgetVisualizza.DataGrid1.Columns(44).HeaderText = "Cita   Otros"
                Gestione_budgetVisualizza.DataGrid1.Columns(45).HeaderText = "Acciones   propias"
                Gestione_budgetVisualizza.DataGrid1.Columns(46).HeaderText = "Otros   comparten"
                Gestione_budgetVisualizza.DataGrid1.Columns(47).HeaderText = "Total   acciones"
                Gestione_budgetVisualizza.DataGrid1.Columns(5).HeaderText = "Bdg.Tot."

            Case "PO"
                Gestione_budgetVisualizza.DataGrid1.Columns(44).HeaderText = "Outros citar"
                Gestione_budgetVisualizza.DataGrid1.Columns(45).HeaderText = "Acções   próprias"
                Gestione_budgetVisualizza.DataGrid1.Columns(46).HeaderText = "Outros   partes"
                Gestione_budgetVisualizza.DataGrid1.Columns(47).HeaderText = "Total   ações"
                Gestione_budgetVisualizza.DataGrid1.Columns(5).HeaderText = "Bdg.Tot."

            Case "FR"
                Gestione_budgetVisualizza.DataGrid1.Columns(44).HeaderText = "Citer   Autres"
                Gestione_budgetVisualizza.DataGrid1.Columns(45).HeaderText = "Actions   propres"
                Gestione_budgetVisualizza.DataGrid1.Columns(46).HeaderText = "Autre   part"
                Gestione_budgetVisualizza.DataGrid1.Columns(47).HeaderText = "Total des  actions"
                Gestione_budgetVisualizza.DataGrid1.Columns(47).HeaderText = "Total des  actions"
                Gestione_budgetVisualizza.DataGrid1.Columns(5).HeaderText = "Bdg.Tot."

            ' Italian fallback for the view grid, matching the default branch of the editing grid
            ' for indexes 44 to 47 and 5.
            Case Else
                Gestione_budgetVisualizza.DataGrid1.Columns(44).HeaderText = "Quota    Terzi"
                Gestione_budgetVisualizza.DataGrid1.Columns(45).HeaderText = "Quota    Ong"
                Gestione_budgetVisualizza.DataGrid1.Columns(46).HeaderText = "Quota    Altri"
                Gestione_budgetVisualizza.DataGrid1.Columns(47).HeaderText = "Quota    Totali"
                Gestione_budgetVisualizza.DataGrid1.Columns(5).HeaderText = "Bdg.Tot."
                Gestione_budgetVisualizza.DataGrid1.Columns(i + 29).HeaderText = "Budget"

        End Select
    End Sub

End Module
