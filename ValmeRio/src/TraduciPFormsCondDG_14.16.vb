' Relabels the column headers of the DataGrid1 grid on six movement forms according to the client
' language code held in Id_LinguaClient. Each public Sub serves one form. It first calls IsLd with
' the form's name and returns at once when that gives 0. It then picks a branch by exact match on
' "EN", "ES", "PO" or "FR", and every other value, including an empty one, falls to the Italian
' headers in Case Else. Within a Sub, every branch writes the same set of column indexes, so
' calling it again after the language changes overwrites each header it set before; the Subs do
' not call one another and can be run alone or in any order.
Partial Module TraduciPFormsCondDG_14
    ''' <summary>
    ''' Handles the contoImport grid, where columns 15/16 and 17/18 receive identical headers in
    ''' pairs, while 9 to 12 get the currency and euro debit/credit labels.
    ''' </summary>
    Public Sub TraduciFormDataGrid_movimenti_contoImport()
        ' Under On Error Resume Next, an assignment that raises is skipped and the next one still
        ' runs. For example, an index past the grid's last column is skipped, so a grid with fewer
        ' columns ends up partly relabeled and the caller sees no error.
        On Error Resume Next

        ' The form name is passed as a literal string; when IsLd returns 0 the Sub returns before
        ' any header of Movimenti_contoImport is touched.
        If IsLd("movimenti_contoImport") = 0 Then Exit Sub

        ' Matching is on the whole string: "EN" takes the English branch, while a value such as
        ' "DE" or "" matches no Case and falls to Case Else, where column 9 becomes "Dare in
        ' Valuta".
        Select Case Id_LinguaClient
            Case "EN"
                ' Columns 15 and 16 are set to the same text in every branch; changing one label
                ' without the other leaves the two columns with different headers in that language
                ' only.
                Movimenti_contoImport.DataGrid1.Columns.Item(15).HeaderText = "Project competence"
                Movimenti_contoImport.DataGrid1.Columns.Item(16).HeaderText = "Project competence"


                Movimenti_contoImport.DataGrid1.Columns.Item(17).HeaderText = "BK.Branch"
                Movimenti_contoImport.DataGrid1.Columns.Item(18).HeaderText = "BK.Branch"

                ' Judging by the Italian headers, indexes 9 and 10 hold the currency amounts and
                ' 11 and 12 the euro amounts. The assignments do not depend on one another, so
                ' their order within a branch has no effect.
                Movimenti_contoImport.DataGrid1.Columns.Item(9).HeaderText = "Debit currency"
                Movimenti_contoImport.DataGrid1.Columns.Item(10).HeaderText = "Credit currency"


                Movimenti_contoImport.DataGrid1.Columns.Item(11).HeaderText = "Debit in"
                Movimenti_contoImport.DataGrid1.Columns.Item(12).HeaderText = "Credit in €"


            Case "ES"
                Movimenti_contoImport.DataGrid1.Columns.Item(15).HeaderText = "Proyectos Competencia"
                Movimenti_contoImport.DataGrid1.Columns.Item(16).HeaderText = "Proyectos Competencia"

                Movimenti_contoImport.DataGrid1.Columns.Item(17).HeaderText = "Reg Sede."
                Movimenti_contoImport.DataGrid1.Columns.Item(18).HeaderText = "Reg Sede."

                Movimenti_contoImport.DataGrid1.Columns.Item(9).HeaderText = "La moneda de crédito"
                Movimenti_contoImport.DataGrid1.Columns.Item(10).HeaderText = "Moneda Crédito"


                Movimenti_contoImport.DataGrid1.Columns.Item(11).HeaderText = "Débito"
                Movimenti_contoImport.DataGrid1.Columns.Item(12).HeaderText = "Crédito €"


            Case "PO"
                Movimenti_contoImport.DataGrid1.Columns.Item(15).HeaderText = "Projeto Competência"
                Movimenti_contoImport.DataGrid1.Columns.Item(16).HeaderText = "Projeto Competência"

                Movimenti_contoImport.DataGrid1.Columns.Item(17).HeaderText = "Sede Reg."
                Movimenti_contoImport.DataGrid1.Columns.Item(18).HeaderText = "Sede Reg."

                Movimenti_contoImport.DataGrid1.Columns.Item(9).HeaderText = "Moeda de crédito"
                Movimenti_contoImport.DataGrid1.Columns.Item(10).HeaderText = "Moeda Crédito"


                Movimenti_contoImport.DataGrid1.Columns.Item(11).HeaderText = "Débito"
                Movimenti_contoImport.DataGrid1.Columns.Item(12).HeaderText = "Crédito €"

            Case "FR"
                Movimenti_contoImport.DataGrid1.Columns.Item(15).HeaderText = "Projet compétence"
                Movimenti_contoImport.DataGrid1.Columns.Item(16).HeaderText = "Projet compétence"

                Movimenti_contoImport.DataGrid1.Columns.Item(17).HeaderText = "Siège Reg."
                Movimenti_contoImport.DataGrid1.Columns.Item(18).HeaderText = "Siège Reg."

                Movimenti_contoImport.DataGrid1.Columns.Item(9).HeaderText = "Monnaie de crédit"
                Movimenti_contoImport.DataGrid1.Columns.Item(10).HeaderText = "Ayant devise"


                Movimenti_contoImport.DataGrid1.Columns.Item(11).HeaderText = "Débit"
                Movimenti_contoImport.DataGrid1.Columns.Item(12).HeaderText = "Crédit €"

            ' Reached for any code other than the four above. Every branch writes the same eight
            ' indexes, which is what lets a language switch replace all of them, so a column added
            ' to one branch needs adding to all five.
            Case Else

                Movimenti_contoImport.DataGrid1.Columns.Item(15).HeaderText = "Progetto competenza"
                Movimenti_contoImport.DataGrid1.Columns.Item(16).HeaderText = "Progetto competenza"

                Movimenti_contoImport.DataGrid1.Columns.Item(17).HeaderText = "Sede Reg."
                Movimenti_contoImport.DataGrid1.Columns.Item(18).HeaderText = "Sede Reg."

                Movimenti_contoImport.DataGrid1.Columns.Item(9).HeaderText = "Dare in Valuta"
                Movimenti_contoImport.DataGrid1.Columns.Item(10).HeaderText = "Avere in Valuta"

                Movimenti_contoImport.DataGrid1.Columns.Item(11).HeaderText = "Dare in €"
                Movimenti_contoImport.DataGrid1.Columns.Item(12).HeaderText = "Avere in €"
        End Select
    End Sub

    ''' <summary>
    ''' Handles a four-column set, 8 to 11, where 8 and 9 are the currency columns and 10 and 11 the
    ''' plain debit and credit columns.
    ''' </summary>
    Public Sub TraduciFormDataGrid_movimenti_DifferenzaCambi()
        On Error Resume Next

        ' A 0 from IsLd for "movimenti_DifferenzaCambi" ends the Sub before the grid is read.
        If IsLd("movimenti_DifferenzaCambi") = 0 Then Exit Sub

        ' Worked case: with Id_LinguaClient = "FR", columns 8, 9, 10 and 11 become "Monnaie de
        ' crédit", "Ayant devise", "Donner" and "Avoir".
        Select Case Id_LinguaClient
            Case "EN"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(10).HeaderText = "Debit"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(11).HeaderText = "Credit"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(8).HeaderText = "Debit currency"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(9).HeaderText = "Credit currency"
            Case "ES"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(10).HeaderText = "Débito"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(11).HeaderText = "Haber"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(8).HeaderText = "La moneda de crédito"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(9).HeaderText = "Moneda Crédito"
            Case "PO"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(10).HeaderText = "Dar"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(11).HeaderText = "Have"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(8).HeaderText = "Moeda de crédito"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(9).HeaderText = "Moeda Crédito"
            Case "FR"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(10).HeaderText = "Donner"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(11).HeaderText = "Avoir"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(8).HeaderText = "Monnaie de crédit"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(9).HeaderText = "Ayant devise"

            ' Unlike the contoImport and Mae grids, the Italian headers for 10 and 11 here carry
            ' no currency marker, just "Dare" and "Avere".
            Case Else
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(10).HeaderText = "Dare"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(11).HeaderText = "Avere"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(8).HeaderText = "Dare in Valuta"
                Movimenti_DifferenzaCambi.DataGrid1.Columns.Item(9).HeaderText = "Avere in Valuta"

        End Select
    End Sub

    ''' <summary>
    ''' Handles the Mae grid, relabeling columns 9 to 12, 14 and 16; columns 13 and 15 and those
    ''' below 9 keep whatever header they already had.
    ''' </summary>
    Public Sub TraduciFormDataGrid_Movimenti_Mae()
        On Error Resume Next

        If IsLd("Movimenti_Mae") = 0 Then Exit Sub

        Select Case Id_LinguaClient
            Case "EN"
                ' Only one column of each pair is named here: 14 for the project label and 16 for
                ' the branch label. In contrast, contoImport writes all of 15 to 18.
                Movimenti_Mae.DataGrid1.Columns.Item(14).HeaderText = "Project competence"
                Movimenti_Mae.DataGrid1.Columns.Item(16).HeaderText = "BK.Branch"

                Movimenti_Mae.DataGrid1.Columns.Item(9).HeaderText = "Debit currency"
                Movimenti_Mae.DataGrid1.Columns.Item(10).HeaderText = "Credit currency"


                Movimenti_Mae.DataGrid1.Columns.Item(11).HeaderText = "Debit in"
                Movimenti_Mae.DataGrid1.Columns.Item(12).HeaderText = "Credit in €"


            Case "ES"
                Movimenti_Mae.DataGrid1.Columns.Item(14).HeaderText = "Proyectos Competencia"
                Movimenti_Mae.DataGrid1.Columns.Item(16).HeaderText = "Reg Sede."

                Movimenti_Mae.DataGrid1.Columns.Item(9).HeaderText = "La moneda de crédito"
                Movimenti_Mae.DataGrid1.Columns.Item(10).HeaderText = "Moneda Crédito"


                Movimenti_Mae.DataGrid1.Columns.Item(11).HeaderText = "Débito"
                Movimenti_Mae.DataGrid1.Columns.Item(12).HeaderText = "Crédito €"


            Case "PO"
                Movimenti_Mae.DataGrid1.Columns.Item(14).HeaderText = "Projeto Competência"
                Movimenti_Mae.DataGrid1.Columns.Item(16).HeaderText = "Sede Reg."

                Movimenti_Mae.DataGrid1.Columns.Item(9).HeaderText = "Moeda de crédito"
                Movimenti_Mae.DataGrid1.Columns.Item(10).HeaderText = "Moeda Crédito"


                Movimenti_Mae.DataGrid1.Columns.Item(11).HeaderText = "Débito"
                Movimenti_Mae.DataGrid1.Columns.Item(12).HeaderText = "Crédito €"

            Case "FR"
                Movimenti_Mae.DataGrid1.Columns.Item(14).HeaderText = "Projet compétence"
                Movimenti_Mae.DataGrid1.Columns.Item(16).HeaderText = "Siège Reg."

                Movimenti_Mae.DataGrid1.Columns.Item(9).HeaderText = "Monnaie de crédit"
                Movimenti_Mae.DataGrid1.Columns.Item(10).HeaderText = "Ayant devise"

                Movimenti_Mae.DataGrid1.Columns.Item(11).HeaderText = "Débit"
                Movimenti_Mae.DataGrid1.Columns.Item(12).HeaderText = "Crédit €"

            ' Italian fallback for any unmatched code; it writes the same six indexes as the four
            ' branches above.
            Case Else

                Movimenti_Mae.DataGrid1.Columns.Item(14).HeaderText = "Progetto competenza"
                Movimenti_Mae.DataGrid1.Columns.Item(16).HeaderText = "Sede Reg."

                Movimenti_Mae.DataGrid1.Columns.Item(9).HeaderText = "Dare in Valuta"
                Movimenti_Mae.DataGrid1.Columns.Item(10).HeaderText = "Avere in Valuta"

                Movimenti_Mae.DataGrid1.Columns.Item(11).HeaderText = "Dare in €"
                Movimenti_Mae.DataGrid1.Columns.Item(12).HeaderText = "Avere in €"
        End Select
    End Sub

    ''' <summary>
    ''' Handles the mastri_trasf grid across columns 7 to 11 and 16 to 18. Column 11 carries a rate
    ''' header ("Rate", "Tasso") rather than an amount.
    ''' </summary>
    Public Sub TraduciFormDataGrid_movimenti_mastri_trasf()
        On Error Resume Next

        If IsLd("movimenti_mastri_trasf") = 0 Then Exit Sub

        Select Case Id_LinguaClient
            Case "EN"
                ' Here the euro debit sits at index 9 and the euro credit at 10, two places to the
                ' left of their positions in the contoImport and Mae grids, so index lists cannot
                ' be copied between Subs.
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(10).HeaderText = "Credit in €"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(11).HeaderText = "Rate"

                ' Columns 16, 17 and 18 get three different headers in each language. In Italian
                ' they are "Sede Reg.", "Sede Comp." and "Sede Amm."
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(16).HeaderText = "BK.Branch"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(17).HeaderText = "Branch"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(18).HeaderText = "Field"


                ' The currency pair is at 7 and 8 in this grid, against 9 and 10 in contoImport
                ' and Mae.
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(7).HeaderText = "Debit currency"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(8).HeaderText = "Credit currency"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(9).HeaderText = "Debit in"


            Case "ES"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(10).HeaderText = "Crédito €"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(11).HeaderText = "Tarifa"

                Movimenti_mastri_trasf.DataGrid1.Columns.Item(16).HeaderText = "Reg Sede."
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(17).HeaderText = "Rama Principal"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(18).HeaderText = "Rama"

                Movimenti_mastri_trasf.DataGrid1.Columns.Item(7).HeaderText = "La moneda de crédito"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(8).HeaderText = "Moneda Crédito"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(9).HeaderText = "Débito"


            Case "PO"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(10).HeaderText = "Crédito €"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(11).HeaderText = "Taxa"

                Movimenti_mastri_trasf.DataGrid1.Columns.Item(16).HeaderText = "Sede Reg."
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(17).HeaderText = "Filial Comp."
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(18).HeaderText = "Filial"

                Movimenti_mastri_trasf.DataGrid1.Columns.Item(7).HeaderText = "Moeda de crédito"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(8).HeaderText = "Moeda Crédito"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(9).HeaderText = "Débito"


            Case "FR"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(10).HeaderText = "Crédit €"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(11).HeaderText = "Taux"

                Movimenti_mastri_trasf.DataGrid1.Columns.Item(16).HeaderText = "Siège Reg."
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(17).HeaderText = "Branche Comp."
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(18).HeaderText = "Branche"

                Movimenti_mastri_trasf.DataGrid1.Columns.Item(7).HeaderText = "Monnaie de crédit"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(8).HeaderText = "Ayant devise"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(9).HeaderText = "Débit"

            ' Default for codes other than EN, ES, PO and FR; it sets the same eight indexes as
            ' the four branches above.
            Case Else


                Movimenti_mastri_trasf.DataGrid1.Columns.Item(10).HeaderText = "Avere in €"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(11).HeaderText = "Tasso"

                Movimenti_mastri_trasf.DataGrid1.Columns.Item(16).HeaderText = "Sede Reg."
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(17).HeaderText = "Sede Comp."
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(18).HeaderText = "Sede Amm."

                Movimenti_mastri_trasf.DataGrid1.Columns.Item(7).HeaderText = "Dare in Valuta"
                Movimenti_mastri_trasf.DataGrid1.Columns.Item(8).HeaderText = "Avere in Valuta"

                Movimenti_mastri_trasf.DataGrid1.Columns.Item(9).HeaderText = "Dare in €"
        End Select
    End Sub

    ''' <summary>
    ''' Handles the OutOfRange grid, with the same four indexes, 8 to 11, as DifferenzaCambi. Here,
    ''' however, 10 and 11 carry the euro debit and credit headers.
    ''' </summary>
    Public Sub TraduciFormDataGrid_movimenti_OutOfRange()
        On Error Resume Next

        If IsLd("movimenti_OutOfRange") = 0 Then Exit Sub

        ' Worked case: an unknown code such as "DE" leads to Case Else. Columns 8, 9, 10 and 11
        ' then become "Dare in Valuta", "Avere in Valuta", "Dare in €" and "Avere in €".
        Select Case Id_LinguaClient
            Case "EN"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(10).HeaderText = "Debit in"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(11).HeaderText = "Credit in €"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(8).HeaderText = "Debit currency"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(9).HeaderText = "Credit currency"
            Case "ES"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(10).HeaderText = "Débito"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(11).HeaderText = "Crédito €"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(8).HeaderText = "La moneda de crédito"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(9).HeaderText = "Moneda Crédito"
            Case "PO"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(10).HeaderText = "Débito"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(11).HeaderText = "Crédito €"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(8).HeaderText = "Moeda de crédito"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(9).HeaderText = "Moeda Crédito"
            Case "FR"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(10).HeaderText = "Débit"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(11).HeaderText = "Crédit €"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(8).HeaderText = "Monnaie de crédit"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(9).HeaderText = "Ayant devise"

            Case Else
                Movimenti_OutOfRange.DataGrid1.Columns.Item(10).HeaderText = "Dare in €"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(11).HeaderText = "Avere in €"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(8).HeaderText = "Dare in Valuta"
                Movimenti_OutOfRange.DataGrid1.Columns.Item(9).HeaderText = "Avere in Valuta"
        End Select
    End Sub
    ''' <summary>
    ''' Handles the Pn_Import grid, the smallest set here: four indexes, 7 to 10. They are laid out
    ''' like columns 7 to 10 of mastri_trasf, without the rate and branch columns.
    ''' </summary>
    Public Sub TraduciFormDataGrid_movimenti_Pn_Import()
        On Error Resume Next

        If IsLd("movimenti_Pn_Import") = 0 Then Exit Sub

        Select Case Id_LinguaClient
            Case "EN"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(10).HeaderText = "Credit in €"
                ' Per the Italian labels in Case Else, 7 and 8 are the currency debit and credit
                ' and 9 and 10 the euro debit and credit.
                Movimenti_Pn_Import.DataGrid1.Columns.Item(7).HeaderText = "Debit currency"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(8).HeaderText = "Credit currency"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(9).HeaderText = "Debit in"
            Case "ES"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(10).HeaderText = "Crédito €"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(7).HeaderText = "La moneda de crédito"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(8).HeaderText = "Moneda Crédito"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(9).HeaderText = "Débito"
            Case "PO"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(10).HeaderText = "Crédito €"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(7).HeaderText = "Moeda de crédito"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(8).HeaderText = "Moeda Crédito"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(9).HeaderText = "Débito"
            Case "FR"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(10).HeaderText = "Crédit €"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(7).HeaderText = "Monnaie de crédit"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(8).HeaderText = "Ayant devise"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(9).HeaderText = "Débit"

            ' Fallback for every code not listed. Because all five branches write indexes 7 to 10,
            ' switching language and calling again replaces each of these headers.
            Case Else
                Movimenti_Pn_Import.DataGrid1.Columns.Item(10).HeaderText = "Avere in €"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(7).HeaderText = "Dare in Valuta"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(8).HeaderText = "Avere in Valuta"
                Movimenti_Pn_Import.DataGrid1.Columns.Item(9).HeaderText = "Dare in €"
        End Select
    End Sub

End Module
