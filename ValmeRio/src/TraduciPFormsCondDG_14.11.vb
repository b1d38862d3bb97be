' Sets the column header texts of two grids on GestioneBudgetPrevisionaleCompleto, DataGrid1 and
' DataGrid2, to English, Spanish, Portuguese, French or Italian, chosen by the code held in
' Id_LinguaClient. The single sub first asks TreatForms.IsLd about the form name and stops unless
' that returns True. It then runs exactly one Select Case branch, which assigns fixed strings to
' columns by index. The sub returns nothing and keeps no state of its own; its only effect is on
' the HeaderText values of the grid columns. Calling it again after the language code changes
' overwrites the same headers with the new language's texts.
Partial Module TraduciPFormsCondDG_14

    '******************************************************************
    Public Sub TraduciFormDataGrid_GestioneBudgetPrevisionaleCompleto()

        ' Any error from here on, such as a column index past the end of a grid's Columns, is
        ' skipped and the next line still runs. A failed header keeps the text it had before, and
        ' nothing signals the failure. After adding, removing or moving grid columns, check every
        ' branch by hand.
        On Error Resume Next

        ' Only the IsLd check on the next line reads this string. Every header line below names
        ' GestioneBudgetPrevisionaleCompleto directly, so changing this text changes only what
        ' IsLd is asked about.
        Dim nomeForm As String = "GestioneBudgetPrevisionaleCompleto"
        ' Leaves the sub before any header is touched unless TreatForms.IsLd returns True for this
        ' form name.
        If TreatForms.IsLd(nomeForm) = False Then Exit Sub

        ' Only the exact values "EN", "ES", "PO" and "FR" pick a translation. Any other value,
        ' including an empty one, falls through to the Italian texts under Case Else.
        Select Case Id_LinguaClient
            ' Each branch sets the same 42 headers: column 4 of DataGrid1 and columns 0 to 40 of
            ' DataGrid2. A column added to the grid needs a line in all five branches, or it keeps
            ' its designer text in some languages.
            Case "EN"

                ' Column 4 is the only DataGrid1 header this sub sets. The other DataGrid1 headers
                ' keep whatever text they already have.
                GestioneBudgetPrevisionaleCompleto.DataGrid1.Columns(4).HeaderText = "Account   Report"
                ' The lines run in text order of the index (0, 1, 10, 11 ... 2, 20 ...), not in
                ' column order. Each assignment stands alone, so their order has no effect.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(0).HeaderText = "Project"
                ' Columns 1 to 5 hold the previous period, in this order: budget, charges, donor,
                ' own, other.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(1).HeaderText = "Budget   Prev. Per"
                ' The months sit in pairs from column 6 to column 29. Month m has its budget at 4
                ' + 2*m and its charges at 5 + 2*m. For March, m = 3 gives columns 10 and 11; for
                ' December, m = 12 gives 28 and 29.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(10).HeaderText = "Budget   Mar"
                ' The charges column always sits one place right of the same month's budget
                ' column. March is therefore 10 and 11, and moving one column of a pair means
                ' moving its partner too.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(11).HeaderText = "Charges   Mar"
                ' April, m = 4: the budget goes to 4 + 8 = 12 and the charges to 13.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(12).HeaderText = "Budget   Apr"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(13).HeaderText = "Charges   Apr"
                ' May, m = 5: the budget goes to 4 + 10 = 14 and the charges to 15.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(14).HeaderText = "Budget   May"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(15).HeaderText = "Charges   May"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(16).HeaderText = "Budget   Jun"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(17).HeaderText = "Charges   Jun"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(18).HeaderText = "Budget   Jul"
                ' Each header is a plain literal, so rewording this text changes only the English
                ' header of column 19. The same column in the other four branches keeps its own
                ' text.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(19).HeaderText = "Charges   July"
                ' Column 2 holds the previous period's charges, the second of columns 1 to 5. It
                ' appears between 19 and 20 only because the index 2 sorts there as text.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(2).HeaderText = "Charges   Per.Prec"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(20).HeaderText = "Budget   Aug"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(21).HeaderText = "Charges   Aug"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(22).HeaderText = "Budget   Set"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(23).HeaderText = "Charges   Set"
                ' October, m = 10: the budget goes to 4 + 20 = 24 and the charges to 25.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(24).HeaderText = "Budget   Oct"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(25).HeaderText = "Charges   Oct"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(26).HeaderText = "Budget   Nov"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(27).HeaderText = "Charges   Nov"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(28).HeaderText = "Budget    Dec"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(29).HeaderText = "Charges   Dec"
                ' Column 3 is the previous period's donor share. The same role falls to column 31
                ' for the whole year and to column 38 for the next period.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(3).HeaderText = "Donor   Per.Prec."
                ' Columns 30 to 35 cover the whole year: budget, donor, own, other, charges, and
                ' the rest of the charges.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(30).HeaderText = "Budget   Year"
                ' The year block keeps the budget first, at 30, but moves the charges to 34, after
                ' the three funding sources. In columns 1 to 5 the charges come second instead, so
                ' the two blocks are not mirror images.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(31).HeaderText = "Year   Donor"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(32).HeaderText = "Year   OWNs"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(33).HeaderText = "Year   Other"
                ' Column 34 holds the whole year's charges and column 35, right after it, the rest
                ' of the charges. Swapping these two columns in the grid means changing both lines
                ' in every branch.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(34).HeaderText = "Charges   Year"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(35).HeaderText = "Charges   Rest"
                ' Columns 36 to 40 cover the next period, in the same order as columns 1 to 5:
                ' budget, charges, donor, own, other.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(36).HeaderText = "Budget   Next"
                ' The next-period index is the previous-period index plus 35. So 1 maps to 36, 2
                ' (charges) maps to 37, and 5 (other) maps to 40.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(37).HeaderText = "Charges   Next"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(38).HeaderText = "Donor   Next"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(39).HeaderText = "OWNs   Next"
                ' DataGrid2 column 4, the previous period's own share, and DataGrid1 column 4, set
                ' at the top of the branch, are separate columns of separate grids. Each changes
                ' without affecting the other.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(4).HeaderText = "OWNs   Previous Period"
                ' Column 40 is the highest index any branch touches, so DataGrid2 needs at least
                ' 41 columns for every line to take effect. With fewer columns, the lines past the
                ' end are skipped without a message.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(40).HeaderText = "Other   Next"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(5).HeaderText = "Others   Prev. Per"
                ' January, m = 1: the budget goes to 4 + 2 = 6 and the charges to 7. This first
                ' month pair starts right after the previous-period block, which ends at column 5.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(6).HeaderText = "Budget   Jan"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(7).HeaderText = "Charges   Jan"
                ' February, m = 2: the budget goes to 8 and the charges to 9. This is the last
                ' English line; control then leaves the Select Case, and the sub ends.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(8).HeaderText = "Budget   Feb"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(9).HeaderText = "Charges   Feb"

            ' Spanish texts. They use the same column indices as the English branch.
            Case "ES"

                ' If DataGrid1 has fewer than five columns, only this line fails. The 41 DataGrid2
                ' lines after it still run and set their headers.
                GestioneBudgetPrevisionaleCompleto.DataGrid1.Columns(4).HeaderText = "Cuenta   Reportar"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(0).HeaderText = "Proyecto"
                ' The runs of spaces inside each text are part of the assigned value. They appear
                ' in the header exactly as written, so they must be kept when a text is reworded.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(1).HeaderText = "Presupuesto   Ante"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(10).HeaderText = "Presupuesto   mar"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(11).HeaderText = "Cargos   mar"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(12).HeaderText = "Presupuesto   abr"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(13).HeaderText = "Cargos   abr"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(14).HeaderText = "Presupuesto   may"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(15).HeaderText = "Cargos   May"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(16).HeaderText = "Presupuesto   jun"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(17).HeaderText = "Cargos   jun"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(18).HeaderText = "Presupuesto   jul"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(19).HeaderText = "Cargos   jul"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(2).HeaderText = "Cargos   Per.Prec."
                ' August, m = 8: the budget goes to 4 + 16 = 20 and the charges to 21, the same
                ' indices as in the English branch.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(20).HeaderText = "Presupuesto   ago"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(21).HeaderText = "Cargos   ago"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(22).HeaderText = "Presupuesto   sep"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(23).HeaderText = "Cargos   sep"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(24).HeaderText = "Presupuesto   oct"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(25).HeaderText = "Cargos   oct"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(26).HeaderText = "Presupuesto   nov"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(27).HeaderText = "Cargos   nov"
                ' December closes the month block at 28 and 29. Column 30 follows it and opens the
                ' whole-year block.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(28).HeaderText = "Presupuesto   dic"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(29).HeaderText = "Cargos   dic"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(3).HeaderText = "Donantes   Per.Prec."
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(30).HeaderText = "Presupuesto   Año"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(31).HeaderText = "Año   Donantes"
                ' Column 32 is the year's own share, the same role that column 4 plays for the
                ' previous period and column 39 for the next.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(32).HeaderText = "Año   ONG"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(33).HeaderText = "Año   Otros"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(34).HeaderText = "Cargos   Año"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(35).HeaderText = "Cargos   Rest"
                ' This is the next-period budget, 1 + 35 = 36, the counterpart of column 1's
                ' previous-period budget.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(36).HeaderText = "Presupuesto   Prox"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(37).HeaderText = "Cargos   Siguiente"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(38).HeaderText = "Donantes   Siguiente"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(39).HeaderText = "ONG   Siguiente"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(4).HeaderText = "ONG   Periodo Anterior"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(40).HeaderText = "Otros   Siguiente"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(5).HeaderText = "Otros   Ante"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(6).HeaderText = "Presupuesto   ene"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(7).HeaderText = "Cargos   ene"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(8).HeaderText = "Presupuesto   feb"
                ' This is the last line of the Spanish branch. Like every branch, it ends on
                ' column 9 because of the text sort, not because 9 is the highest index.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(9).HeaderText = "Cargos   feb"

            ' "PO" is the code that selects these Portuguese texts. The indices match the other
            ' branches.
            Case "PO"

                ' Every branch writes to the same column indices. Switching the language and
                ' calling the sub again therefore leaves none of the earlier language's texts in
                ' these headers, provided each line succeeds.
                GestioneBudgetPrevisionaleCompleto.DataGrid1.Columns(4).HeaderText = "Relatório   conta"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(0).HeaderText = "Projeto"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(1).HeaderText = "Orçamento   Ante"
                ' March sits at 10 and 11 in this branch as well. Across the branches only the
                ' texts differ, never the indices.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(10).HeaderText = "Orçamento   Mar"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(11).HeaderText = "Despesas   Mar"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(12).HeaderText = "Orçamento   abr"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(13).HeaderText = "Despesas   abr"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(14).HeaderText = "Orçamento   Mai"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(15).HeaderText = "Despesas   Mai"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(16).HeaderText = "Orçamento   jun"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(17).HeaderText = "Despesas   jun"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(18).HeaderText = "Orçamento   jul"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(19).HeaderText = "Despesas   jul"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(2).HeaderText = "Despesas   Per.Prec."
                ' August, m = 8: the budget goes to 20 and the charges to 21.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(20).HeaderText = "Orçamento   ago"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(21).HeaderText = "Despesas   ago"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(22).HeaderText = "Orçamento   set"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(23).HeaderText = "Despesas   set"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(24).HeaderText = "Orçamento   out"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(25).HeaderText = "Despesas   out"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(26).HeaderText = "Orçamento   nov"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(27).HeaderText = "Despesas   nov"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(28).HeaderText = "Orçamento   dez"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(29).HeaderText = "Despesas   dez"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(3).HeaderText = "Doador   Per.Prec."
                ' The Portuguese year block starts at 30 with the budget, and its charges come
                ' four places later, at 34.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(30).HeaderText = "Orçamento   Ano"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(31).HeaderText = "Ano   Donor"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(32).HeaderText = "Ano   ONGs"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(33).HeaderText = "Ano   Outro"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(34).HeaderText = "Despesas   Ano"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(35).HeaderText = "Despesas   Resto"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(36).HeaderText = "Orçamento   Próx"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(37).HeaderText = "Despesas   Próximo"
                ' Column 38 is the next period's donor share: column 3 + 35.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(38).HeaderText = "Doador   Próximo"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(39).HeaderText = "ONGs   Próximo"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(4).HeaderText = "ONGs   Período Anterior"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(40).HeaderText = "Outros   Próximo"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(5).HeaderText = "Outros   Ante"
                ' The January pair is 6 and 7 here, as in the other branches. The month block
                ' always runs from 6 to 29, which is twelve pairs.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(6).HeaderText = "Orçamento   jan"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(7).HeaderText = "Despesas   jan"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(8).HeaderText = "Orçamento   Fev"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(9).HeaderText = "Despesas   Fev"

            ' French texts. The indices match the other branches.
            Case "FR"

                ' Like the other branches, the French branch sets DataGrid1 before DataGrid2. The
                ' order has no effect on the result, but keeping it the same lets the five
                ' branches be compared line by line.
                GestioneBudgetPrevisionaleCompleto.DataGrid1.Columns(4).HeaderText = "Compte   Rapport"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(0).HeaderText = "Projet"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(1).HeaderText = "Budget   précédente"
                ' March, m = 3: 4 + 6 = 10 for the budget and 11 for the charges.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(10).HeaderText = "Budget   Mar"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(11).HeaderText = "Charges   Mar"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(12).HeaderText = "Budget   Avr"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(13).HeaderText = "Charges   Avr"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(14).HeaderText = "Budget   May"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(15).HeaderText = "Charges   Mai"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(16).HeaderText = "Budget   Juin"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(17).HeaderText = "Charges   Juin"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(18).HeaderText = "Budget   Jui"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(19).HeaderText = "Charges   Jui"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(2).HeaderText = "Charges   Per.Prec."
                ' August, m = 8: the budget goes to 20 and the charges to 21.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(20).HeaderText = "Budget   Aoû"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(21).HeaderText = "Charges   Aoû"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(22).HeaderText = "Budget   Sep"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(23).HeaderText = "Charges   Sep"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(24).HeaderText = "Budget   Oct"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(25).HeaderText = "Charges   Oct"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(26).HeaderText = "Budget   Nov"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(27).HeaderText = "Charges   Nov"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(28).HeaderText = "Budget   Déc"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(29).HeaderText = "Charges   Déc"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(3).HeaderText = "Donateur   Per.Prec."
                ' Column 30 is the first of the six year columns, 30 to 35, which sit between the
                ' month block and the next-period block.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(30).HeaderText = "Budget   Année"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(31).HeaderText = "Année   donateurs"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(32).HeaderText = "ONG   Année"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(33).HeaderText = "Année   Autres"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(34).HeaderText = "Charges   Année"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(35).HeaderText = "Charges   Rest"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(36).HeaderText = "Budget   Next"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(37).HeaderText = "Charges   Next"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(38).HeaderText = "Donateur   Next"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(39).HeaderText = "ONG   Next"
                ' Previous-period own share at column 4. Its next-period counterpart is column 4 +
                ' 35 = 39, set two lines above.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(4).HeaderText = "ONG   période précédente"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(40).HeaderText = "Autres   Next"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(5).HeaderText = "Autre   précédente"
                ' January, m = 1: the budget goes to 6 and the charges to 7.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(6).HeaderText = "Budget   Jan"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(7).HeaderText = "Charges   Jan"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(8).HeaderText = "Budget   Fév"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(9).HeaderText = "Charges   Fév"

            ' Italian is the default: it applies to every code not listed above.
            Case Else

                ' Column 4 of DataGrid1 and columns 0 to 40 of DataGrid2 are set here too. The
                ' Italian texts stay in force for any language without its own branch.
                GestioneBudgetPrevisionaleCompleto.DataGrid1.Columns(4).HeaderText = "Conto     Report"
                ' Column 0 is the project column. In every branch its header is a single word with
                ' no runs of spaces.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(0).HeaderText = "Progetto"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(1).HeaderText = "Budget     Per.Prec"
                ' The Italian texts use wider runs of spaces than the other branches. The spaces
                ' are part of each value and show in the header as written.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(10).HeaderText = "Budget     Budget     Mar"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(11).HeaderText = "Spese      Mar"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(12).HeaderText = "Budget     Apr"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(13).HeaderText = "Spese      Apr"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(14).HeaderText = "Budget     Budget    Mag"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(15).HeaderText = "Spese      Mag"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(16).HeaderText = "Budget     Giu"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(17).HeaderText = "Spese      Spese     Giu"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(18).HeaderText = "Budget     Lug"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(19).HeaderText = "Spese      Lug"
                ' This is the previous period's charges, the second of columns 1 to 5. Its
                ' next-period counterpart is column 37.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(2).HeaderText = "Spese     Spese     Per.Prec."
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(20).HeaderText = "Budget     Budget    Ago"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(21).HeaderText = "Spese      Ago"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(22).HeaderText = "Budget      Set"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(23).HeaderText = "Spese      Set"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(24).HeaderText = "Budget     Budget    Ott"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(25).HeaderText = "Spese      Spese     Ott"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(26).HeaderText = "Budget     Nov"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(27).HeaderText = "Spese      Nov"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(28).HeaderText = "Budget     Dic"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(29).HeaderText = "Spese      Spese     Dic"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(3).HeaderText = "Donor    Per.Prec."
                ' The year block starts here with the budget at 30, followed by donor, own and
                ' other at 31 to 33.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(30).HeaderText = "Budget     Budget     Anno"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(31).HeaderText = "Anno    Donor"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(32).HeaderText = "Anno    ONG"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(33).HeaderText = "Anno    Altri"
                ' Column 34 holds the year's charges and 35, on the next line, the rest of the
                ' charges, the same as in every branch.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(34).HeaderText = "Spese     Anno"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(35).HeaderText = "Spese     Resto"
                ' The next-period block runs from 36 to 40, which is the previous-period columns 1
                ' to 5 shifted by 35.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(36).HeaderText = "Budget    Next"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(37).HeaderText = "Spese     Next"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(38).HeaderText = "Donor    Next"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(39).HeaderText = "ONG    Next"
                ' DataGrid2 column 4 holds the previous period's own share. It is independent of
                ' DataGrid1 column 4, set at the top of this branch.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(4).HeaderText = "ONG     Per.Prec."
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(40).HeaderText = "Altri    Next"
                ' Column 5 closes the previous-period block. The month pairs start at column 6, on
                ' the next line.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(5).HeaderText = "Altri       Per.Prec"
                ' January, m = 1: the budget goes to 4 + 2 = 6 and the charges to 7.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(6).HeaderText = "Budget     Gen"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(7).HeaderText = "Spese     Gen"
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(8).HeaderText = "Budget     Budget     Feb"
                ' February's charges column, 5 + 2*2 = 9, is the last Italian line. After it the
                ' Select Case ends and the sub returns.
                GestioneBudgetPrevisionaleCompleto.DataGrid2.Columns(9).HeaderText = "Spese      Spese     Feb"

        End Select

    End Sub


End Module
