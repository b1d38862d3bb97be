' Returns the question text for budget and financial-plan prompts in the client's language. Each
' function stands alone and reads only the shared Id_LinguaClient value. It returns one fixed
' string for each supported code, with Italian as the default. Callers only need to set that value
' before asking for a prompt.
Imports System.Data.SqlClient

Partial Module ModuleTraduzioni

    ''' <summary>
    ''' Each prompt reads Id_LinguaClient when it is called, so set the language before asking for
    ''' any prompt text.
    ''' </summary>
    Public Function S_AskSoloInterim() As String
        ' Any runtime error inside the function is suppressed instead of reaching the caller.
        On Error Resume Next

        ' Only EN, ES, PO and FR have their own text.
        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I use only interim budget?"
            Case "ES"
                Return "Para mostrar solo el presupuesto del período?"
            Case "PO"
                Return "Você quer ver apenas o orçamento do período?"
            Case "FR"
                Return "Voulez-vous voir que le budget de l'exercice?"
            ' Italian is the fallback for every code not listed above.
            Case Else
                Return "Vuoi visualizzare solo il budget del periodo?"
        End Select

    End Function


    ''' <summary>
    ''' Question text about creating the budget table, chosen by the same language lookup and
    ''' Italian default as the other prompts.
    ''' </summary>
    Public Function S_AskCreaBudget() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I create the budget table?"
            Case "ES"
                Return "Debería crear la tabla de presupuesto?"
            Case "PO"
                Return "Devo criar a tabela de orçamento?"
            Case "FR"
                Return "Dois-je créer la table de budget?"
            Case Else
                Return "Vuoi creare  il budget ?"
        End Select

    End Function

    ''' <summary>
    ''' Question text about exporting budgets, chosen by the same code lookup.
    ''' </summary>
    Public Function S_AskExpBudget() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I export the budgets?"
            Case "ES"
                Return "Debería exportar las tablas de presupuesto?"
            Case "PO"
                Return "Devo exportar  tabela de orçamento?"
            Case "FR"
                Return "Dois-je exporter la table de budget?"
            Case Else
                Return "Vuoi esportare i budget ?"
        End Select

    End Function


    ''' <summary>
    ''' Question text about exporting the financial plan for every project; for example, a code of
    ''' "DE" matches no case and gets the Italian text.
    ''' </summary>
    Public Function S_ExpPianFin() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I export Financial Plan for all your projects?"
            Case "ES"
                Return "Debo exportar Plan Financiero para todos sus proyectos?"
            Case "PO"
                Return "Devo exportar Plano Financeiro para todos os seus projetos?"
            Case "FR"
                Return "Devrais-je exporter plan financier pour tous vos projets?"
            Case Else
                Return "Sei sicuro di voler esportare il previsionale di tutti progetti ? "
        End Select

    End Function

End Module
