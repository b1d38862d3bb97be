' Sets the column header captions of the DataGrid1 grid on three forms, choosing the text by the
' client language code in Id_LinguaClient. Each public Sub works on its own. It passes its form's
' name to IsLd and leaves without touching the grid if that returns False. Otherwise it runs one
' branch of a Select Case on the code: "EN", "ES", "PO" and "FR" each have a branch, and every
' other value takes Case Else, which writes the Italian captions. Nothing is kept between calls,
' so after Id_LinguaClient changes, calling a Sub again rewrites only the columns that Sub covers.
Partial Module TraduciPFormsCondDG_14
    ''' <summary>
    ''' Writes captions for Personale.DataGrid1 column indexes 0 to 4, 6 to 17 and 19 to 31. Indexes
    ''' 5 and 18 are set in no branch, so they keep whatever caption they had before the call. A
    ''' caption stays until it is written again, so an index listed in one branch but left out of
    ''' another would keep an earlier language's text after a switch. Each branch therefore has to
    ''' cover the same set of indexes.
    ''' </summary>
    Public Sub TraduciFormDataGrid_Personale()
        ' With Resume Next, a failing assignment, such as an index past the grid's last column, is
        ' skipped and the later captions are still written. No error reaches the caller, so a bad
        ' index shows only as a header that never changes.
        On Error Resume Next
        Dim FR As String
        FR = "Personale"
        ' FR only carries the form name for IsLd. When IsLd returns False the Sub ends before the
        ' grid is referenced at all.
        If Not IsLd(FR) Then Exit Sub

        ' The code is matched against literal strings. Under Visual Basic's default binary Option
        ' Compare the match is case-sensitive, so "en" would fall to Case Else. Example: "FR" sets
        ' index 13 to "Montant   mensuel", while "DE" matches no listed code and sets index 13 to
        ' "Comp." followed by the spacing characters and "mensili".
        Select Case Id_LinguaClient
            ' The assignments are not in index order. Each one targets a fixed index, so order
            ' only matters where an index is written twice, and then the last write wins. In this
            ' branch and the ES, PO and FR branches, these index pairs carry matching labels: 0/1,
            ' 2/3, 8/10, 11/19, 12/20, 13/21, 14/22, 15/24, 16/25, 27/30 and 29/31. Editing one
            ' label usually means editing its partner too.
            Case "EN"
                Personale.DataGrid1.Columns(0).HeaderText = "Project"
                Personale.DataGrid1.Columns(1).HeaderText = "Project"
                Personale.DataGrid1.Columns(10).HeaderText = "Date   Start Agreement"
                Personale.DataGrid1.Columns(11).HeaderText = "Year   fee"
                Personale.DataGrid1.Columns(12).HeaderText = "Curr"
                Personale.DataGrid1.Columns(13).HeaderText = "Amount   monthly"
                Personale.DataGrid1.Columns(14).HeaderText = "Daily allowance"
                Personale.DataGrid1.Columns(15).HeaderText = "DD"
                Personale.DataGrid1.Columns(16).HeaderText = "Amount   Month"
                Personale.DataGrid1.Columns(17).HeaderText = "Type   Agreement"
                Personale.DataGrid1.Columns(19).HeaderText = "Year   fee"
                Personale.DataGrid1.Columns(2).HeaderText = "Collaborator"
                Personale.DataGrid1.Columns(20).HeaderText = "Curr"
                Personale.DataGrid1.Columns(21).HeaderText = "Amount   monthly"
                Personale.DataGrid1.Columns(22).HeaderText = "Daily allowance"
                ' Index 23 has no partner index in any branch. Its "Perdiem   Max" label is the
                ' same in all four non-default branches.
                Personale.DataGrid1.Columns(23).HeaderText = "Perdiem   Max"
                Personale.DataGrid1.Columns(23).HeaderText = "Perdiem   Max"
                Personale.DataGrid1.Columns(24).HeaderText = "DD"
                Personale.DataGrid1.Columns(25).HeaderText = "Amount   Month"
                Personale.DataGrid1.Columns(26).HeaderText = "Contract   MAE"
                Personale.DataGrid1.Columns(27).HeaderText = "Fee   paid"
                Personale.DataGrid1.Columns(28).HeaderText = "Donation"
                Personale.DataGrid1.Columns(29).HeaderText = "Contr."
                Personale.DataGrid1.Columns(3).HeaderText = "Collaborator"
                Personale.DataGrid1.Columns(30).HeaderText = "Fee   paid"
                Personale.DataGrid1.Columns(31).HeaderText = "Contr."
                Personale.DataGrid1.Columns(4).HeaderText = "Branh   Payment"
                Personale.DataGrid1.Columns(6).HeaderText = "Description   function"
                Personale.DataGrid1.Columns(7).HeaderText = "Budget   Line"
                Personale.DataGrid1.Columns(8).HeaderText = "Date   Start Agreement"
                Personale.DataGrid1.Columns(9).HeaderText = "Date   Agreement"

            Case "ES"
                Personale.DataGrid1.Columns(0).HeaderText = "Proyecto"
                Personale.DataGrid1.Columns(1).HeaderText = "Proyecto"
                Personale.DataGrid1.Columns(10).HeaderText = "Inicio   Acuerdo"
                Personale.DataGrid1.Columns(11).HeaderText = "Año   tarifa"
                Personale.DataGrid1.Columns(12).HeaderText = "Mon"
                Personale.DataGrid1.Columns(13).HeaderText = "Monto   mensual"
                Personale.DataGrid1.Columns(14).HeaderText = "Subsidio diario"
                Personale.DataGrid1.Columns(15).HeaderText = "DD"
                Personale.DataGrid1.Columns(16).HeaderText = "Monto   Mes"
                Personale.DataGrid1.Columns(17).HeaderText = "Escriba   Acuerdo"
                Personale.DataGrid1.Columns(19).HeaderText = "Año   tarifa"
                Personale.DataGrid1.Columns(2).HeaderText = "Colaborador"
                Personale.DataGrid1.Columns(20).HeaderText = "Mon"
                Personale.DataGrid1.Columns(21).HeaderText = "Monto   mensual"
                Personale.DataGrid1.Columns(22).HeaderText = "Subsidio diario"
                Personale.DataGrid1.Columns(23).HeaderText = "Perdiem   Max"
                Personale.DataGrid1.Columns(23).HeaderText = "Perdiem   Max"
                Personale.DataGrid1.Columns(24).HeaderText = "DD"
                Personale.DataGrid1.Columns(25).HeaderText = "Monto   Mes"
                Personale.DataGrid1.Columns(26).HeaderText = "Contrato   MAE"
                Personale.DataGrid1.Columns(27).HeaderText = "Cuota   pagada"
                Personale.DataGrid1.Columns(28).HeaderText = "Donación"
                Personale.DataGrid1.Columns(29).HeaderText = "Contr."
                Personale.DataGrid1.Columns(3).HeaderText = "Colaborador"
                Personale.DataGrid1.Columns(30).HeaderText = "Cuota   pagada"
                Personale.DataGrid1.Columns(31).HeaderText = "Contr."
                Personale.DataGrid1.Columns(4).HeaderText = "Sede   Pago"
                Personale.DataGrid1.Columns(6).HeaderText = "Descripción   función"
                Personale.DataGrid1.Columns(7).HeaderText = "Linea   Presupuesto"
                Personale.DataGrid1.Columns(8).HeaderText = "Inicio   Acuerdo"
                Personale.DataGrid1.Columns(9).HeaderText = "Acuerdo   Fecha"

            Case "PO"
                Personale.DataGrid1.Columns(0).HeaderText = "Projeto"
                Personale.DataGrid1.Columns(1).HeaderText = "Projeto"
                Personale.DataGrid1.Columns(10).HeaderText = "Iniciar   Acordo"
                Personale.DataGrid1.Columns(11).HeaderText = "Ano   Taxa"
                Personale.DataGrid1.Columns(12).HeaderText = "Moeda"
                Personale.DataGrid1.Columns(13).HeaderText = "Montante   mensal"
                Personale.DataGrid1.Columns(14).HeaderText = "Subsídio diário"
                Personale.DataGrid1.Columns(15).HeaderText = "DD"
                Personale.DataGrid1.Columns(16).HeaderText = "Montante   mês"
                Personale.DataGrid1.Columns(17).HeaderText = "Escreva   Acordo"
                Personale.DataGrid1.Columns(19).HeaderText = "Ano   Taxa"
                Personale.DataGrid1.Columns(2).HeaderText = "Colaborador"
                Personale.DataGrid1.Columns(20).HeaderText = "Moeda"
                Personale.DataGrid1.Columns(21).HeaderText = "Montante   mensal"
                Personale.DataGrid1.Columns(22).HeaderText = "Subsídio diário"
                Personale.DataGrid1.Columns(23).HeaderText = "Perdiem   Max"
                Personale.DataGrid1.Columns(23).HeaderText = "Perdiem   Max"
                Personale.DataGrid1.Columns(24).HeaderText = "DD"
                Personale.DataGrid1.Columns(25).HeaderText = "Montante   mês"
                Personale.DataGrid1.Columns(26).HeaderText = "Contrato   MAE"
                Personale.DataGrid1.Columns(27).HeaderText = "Taxa   paga"
                Personale.DataGrid1.Columns(28).HeaderText = "Doação"
                Personale.DataGrid1.Columns(29).HeaderText = "Contr."
                Personale.DataGrid1.Columns(3).HeaderText = "Colaborador"
                Personale.DataGrid1.Columns(30).HeaderText = "Taxa   paga"
                Personale.DataGrid1.Columns(31).HeaderText = "Contr."
                Personale.DataGrid1.Columns(4).HeaderText = "Sede   Pagamento"
                Personale.DataGrid1.Columns(6).HeaderText = "Descrição da  função"
                Personale.DataGrid1.Columns(6).HeaderText = "Descrição da  função"
                Personale.DataGrid1.Columns(7).HeaderText = "Linha   Orçamento"
                Personale.DataGrid1.Columns(8).HeaderText = "Iniciar   Acordo"
                Personale.DataGrid1.Columns(9).HeaderText = "Acordo   data"

            ' Unlike the other three language branches, this one gives indexes 8 and 10 the single
            ' word "Accord" and index 7 the single word "Ligne" instead of two-word captions.
            Case "FR"
                Personale.DataGrid1.Columns(0).HeaderText = "Projet"
                Personale.DataGrid1.Columns(1).HeaderText = "Projet"
                Personale.DataGrid1.Columns(10).HeaderText = "Accord"
                Personale.DataGrid1.Columns(11).HeaderText = "Année   taxe"
                Personale.DataGrid1.Columns(12).HeaderText = "Monn"
                Personale.DataGrid1.Columns(13).HeaderText = "Montant   mensuel"
                Personale.DataGrid1.Columns(14).HeaderText = "Indemnité journalière"
                Personale.DataGrid1.Columns(15).HeaderText = "DD"
                Personale.DataGrid1.Columns(16).HeaderText = "Montant   Mois"
                Personale.DataGrid1.Columns(17).HeaderText = "Type   d'accord"
                Personale.DataGrid1.Columns(19).HeaderText = "Année   taxe"
                Personale.DataGrid1.Columns(2).HeaderText = "Collaborateur"
                Personale.DataGrid1.Columns(20).HeaderText = "Monn"
                Personale.DataGrid1.Columns(21).HeaderText = "Montant   mensuel"
                Personale.DataGrid1.Columns(22).HeaderText = "Indemnité journalière"
                Personale.DataGrid1.Columns(23).HeaderText = "Perdiem   Max"
                Personale.DataGrid1.Columns(23).HeaderText = "Perdiem   Max"
                Personale.DataGrid1.Columns(24).HeaderText = "DD"
                Personale.DataGrid1.Columns(25).HeaderText = "Montant   Mois"
                Personale.DataGrid1.Columns(26).HeaderText = "Contrat   MAE"
                Personale.DataGrid1.Columns(27).HeaderText = "Frais   payés"
                Personale.DataGrid1.Columns(28).HeaderText = "Donation"
                Personale.DataGrid1.Columns(29).HeaderText = "Contr."
                Personale.DataGrid1.Columns(3).HeaderText = "Collaborateur"
                Personale.DataGrid1.Columns(30).HeaderText = "Frais   payés"
                Personale.DataGrid1.Columns(31).HeaderText = "Contr."
                Personale.DataGrid1.Columns(4).HeaderText = "Siège   Paiement"
                Personale.DataGrid1.Columns(6).HeaderText = "Description   fonction"
                Personale.DataGrid1.Columns(7).HeaderText = "Ligne"
                Personale.DataGrid1.Columns(8).HeaderText = "Accord"
                Personale.DataGrid1.Columns(9).HeaderText = "Date de Accord de  "

            ' Handles every code not listed above, so this branch decides what the grid shows for
            ' any unexpected Id_LinguaClient value. Here the pairing breaks at two places: index
            ' 14 reads "Data Fine   Funzione" against "Diaria" at 22, and index 15 reads "Durata
            ' Contratto" against "GG" at 24. A change made to the pairs in the other branches
            ' cannot be copied here blindly.
            Case Else
                Personale.DataGrid1.Columns(0).HeaderText = "Progetto"
                Personale.DataGrid1.Columns(1).HeaderText = "Progetto"
                ' ChrW(160) returns U+00A0, the no-break space. This caption is therefore "Data
                ' In. ", then a no-break space, two ordinary spaces, another no-break space, then
                ' "Contratto". The other branches use only ordinary spaces. Any code that compares
                ' header text must use these exact characters for this language.
                Personale.DataGrid1.Columns(10).HeaderText = "Data In. " & ChrW(160) & "  " & ChrW(160) & "Contratto"
                Personale.DataGrid1.Columns(11).HeaderText = "Anno " & ChrW(160) & "  " & ChrW(160) & "emol."
                Personale.DataGrid1.Columns(12).HeaderText = "Val."
                Personale.DataGrid1.Columns(13).HeaderText = "Comp. " & ChrW(160) & "  " & ChrW(160) & "mensili"
                Personale.DataGrid1.Columns(14).HeaderText = "Data Fine   Funzione"
                Personale.DataGrid1.Columns(15).HeaderText = "Durata   Contratto"
                Personale.DataGrid1.Columns(16).HeaderText = "Importo " & ChrW(160) & "  " & ChrW(160) & "Mese"
                Personale.DataGrid1.Columns(17).HeaderText = "Tipo " & ChrW(160) & "  " & ChrW(160) & "Contratto"
                Personale.DataGrid1.Columns(19).HeaderText = "Anno " & ChrW(160) & "  " & ChrW(160) & "emol."
                Personale.DataGrid1.Columns(2).HeaderText = "Collaboratore"
                Personale.DataGrid1.Columns(20).HeaderText = "Val."
                Personale.DataGrid1.Columns(21).HeaderText = "Comp. " & ChrW(160) & "  " & ChrW(160) & "mensili"
                Personale.DataGrid1.Columns(22).HeaderText = "Diaria"
                ' This caption, and the one at index 26, puts two no-break spaces before the last
                ' word instead of one. Their spacing differs from the rest of this branch.
                Personale.DataGrid1.Columns(23).HeaderText = "Diaria " & ChrW(160) & "  " & ChrW(160) & ChrW(160) & "Max"
                Personale.DataGrid1.Columns(23).HeaderText = "Diaria " & ChrW(160) & "  " & ChrW(160) & ChrW(160) & "Max"
                Personale.DataGrid1.Columns(24).HeaderText = "GG"
                Personale.DataGrid1.Columns(25).HeaderText = "Importo " & ChrW(160) & "  " & ChrW(160) & "Mese"
                Personale.DataGrid1.Columns(26).HeaderText = "Contr. " & ChrW(160) & "  " & ChrW(160) & ChrW(160) & "MAE"
                Personale.DataGrid1.Columns(27).HeaderText = "Emol. " & ChrW(160) & "  " & ChrW(160) & "pagati"
                Personale.DataGrid1.Columns(28).HeaderText = "Donazione"
                Personale.DataGrid1.Columns(29).HeaderText = "Contr. " & ChrW(160) & "  " & ChrW(160) & "o"
                Personale.DataGrid1.Columns(3).HeaderText = "Collaboratore"
                Personale.DataGrid1.Columns(30).HeaderText = "Emol. " & ChrW(160) & "  " & ChrW(160) & "pagati"
                Personale.DataGrid1.Columns(31).HeaderText = "Contr. " & ChrW(160) & "  " & ChrW(160) & "o"
                Personale.DataGrid1.Columns(4).HeaderText = "Sede " & ChrW(160) & "  " & ChrW(160) & "Pagamento"
                Personale.DataGrid1.Columns(6).HeaderText = "Descrizione " & ChrW(160) & "  " & ChrW(160) & "funzione"
                ' Index 7 has one no-break space before the ordinary spaces and none after, unlike
                ' the balanced pattern in the captions around it.
                Personale.DataGrid1.Columns(7).HeaderText = "Budget " & ChrW(160) & "  Line"
                Personale.DataGrid1.Columns(8).HeaderText = "Data In. " & ChrW(160) & "  " & ChrW(160) & "Contratto"
                ' Index 9 uses only ordinary spaces, and so do the single-word captions at 0 to 3,
                ' 12, 14, 15, 22, 24 and 28. Only some captions in this branch contain U+00A0.
                Personale.DataGrid1.Columns(9).HeaderText = "Data   Contratto"

        End Select
    End Sub

    ''' <summary>
    ''' Sets only column indexes 1 to 3 of ProgettiRendiconto.DataGrid1. Index 0 and any index above
    ''' 3 keep their current captions. The same IsLd guard and Resume Next behaviour apply: a
    ''' missing column silently leaves that caption unchanged.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ProgettiRendiconto()
        On Error Resume Next
        Dim FR As String
        FR = "ProgettiRendiconto"
        If Not IsLd(FR) Then Exit Sub

        ' Example: "PO" sets index 2 to "Valor" and index 3 to "Data do relatório". Any code
        ' outside the four listed gives "Importo" and "Data report".
        Select Case Id_LinguaClient
            Case "EN"
                ProgettiRendiconto.DataGrid1.Columns(1).HeaderText = "Project"
                ProgettiRendiconto.DataGrid1.Columns(2).HeaderText = "Amount"
                ProgettiRendiconto.DataGrid1.Columns(3).HeaderText = "Report Date"
                ' Exit Sub leaves the procedure at once. Because nothing follows End Select, this
                ' has the same effect as falling through, and the three captions above are the
                ' final result.
                Exit Sub
            Case "ES"
                ProgettiRendiconto.DataGrid1.Columns(1).HeaderText = "Proyecto"
                ProgettiRendiconto.DataGrid1.Columns(2).HeaderText = "Importe"
                ProgettiRendiconto.DataGrid1.Columns(3).HeaderText = "Informe Fecha"
                Exit Sub
            Case "PO"
                ProgettiRendiconto.DataGrid1.Columns(1).HeaderText = "Projeto"
                ProgettiRendiconto.DataGrid1.Columns(2).HeaderText = "Valor"
                ProgettiRendiconto.DataGrid1.Columns(3).HeaderText = "Data do relatório"
                Exit Sub
            Case "FR"
                ProgettiRendiconto.DataGrid1.Columns(1).HeaderText = "Projet"
                ProgettiRendiconto.DataGrid1.Columns(2).HeaderText = "Montant"
                ProgettiRendiconto.DataGrid1.Columns(3).HeaderText = "Date du rapport"
                Exit Sub
            Case Else
                ProgettiRendiconto.DataGrid1.Columns(1).HeaderText = "Progetto"
                ProgettiRendiconto.DataGrid1.Columns(2).HeaderText = "Importo"
                ProgettiRendiconto.DataGrid1.Columns(3).HeaderText = "Data report"
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Same guard-and-select pattern for column indexes 1 to 3 of Revisione_budget.DataGrid1. The
    ''' string handed to IsLd is "revisione_budget" exactly as written here, while the form itself
    ''' is reached through the case-insensitive identifier Revisione_budget.
    ''' </summary>
    Public Sub TraduciFormDataGrid_revisione_budget()
        On Error Resume Next
        Dim FR As String
        FR = "revisione_budget"
        If Not IsLd(FR) Then Exit Sub

        Select Case Id_LinguaClient
            Case "EN"
                Revisione_budget.DataGrid1.Columns(1).HeaderText = "Account"
                ' Whatever is written here is the exact text shown in the header. Nothing in this
                ' code checks it or looks it up elsewhere, so a label change takes effect on the
                ' next call.
                Revisione_budget.DataGrid1.Columns(2).HeaderText = "Budget Ltem"
                Revisione_budget.DataGrid1.Columns(3).HeaderText = "Initial"
                Exit Sub
            Case "ES"
                Revisione_budget.DataGrid1.Columns(1).HeaderText = "Cuenta"
                Revisione_budget.DataGrid1.Columns(2).HeaderText = "Rubro"
                Revisione_budget.DataGrid1.Columns(3).HeaderText = "Inicial"
                Exit Sub
            Case "PO"
                Revisione_budget.DataGrid1.Columns(1).HeaderText = "Conta"
                Revisione_budget.DataGrid1.Columns(2).HeaderText = "Rubrica orçamental"
                Revisione_budget.DataGrid1.Columns(3).HeaderText = "Inicial"
                Exit Sub
            Case "FR"
                Revisione_budget.DataGrid1.Columns(1).HeaderText = "Compte"
                Revisione_budget.DataGrid1.Columns(2).HeaderText = "Poste budgétaire"
                Revisione_budget.DataGrid1.Columns(3).HeaderText = "Initial"
                Exit Sub
            ' Unlike every other branch in this Sub, this one ends without Exit Sub. Control
            ' reaches End Select and then End Sub, so the result is the same.
            Case Else
                Revisione_budget.DataGrid1.Columns(1).HeaderText = "Conto"
                ' The default branch writes the English words "Budget Line" at index 2, while
                ' indexes 1 and 3 get Italian words. The "EN" branch uses a different text at this
                ' index.
                Revisione_budget.DataGrid1.Columns(2).HeaderText = "Budget Line"
                Revisione_budget.DataGrid1.Columns(3).HeaderText = "Iniziale"
        End Select
    End Sub

End Module
