' Sets the column header captions of the data grids on two forms, e_finanziatori and
' ElaboraBudgetFisso, in the client language held in Id_LinguaClient. Each routine first asks
' TreatForms.IsLd about its form by name and leaves everything untouched when that returns False.
' It then picks one branch of a Select Case on the language code and assigns literal captions by
' column index. "EN", "ES", "PO" and "FR" each have a branch, and any other code gets Italian.
' Columns a routine does not name keep whatever header they already had, so callers can rely only
' on the indexes listed here being relabelled.
Partial Module TraduciPFormsCondDG_14
    ''' <summary>
    ''' Relabels columns 1, 3, 5, 6 and 7 of e_finanziatori.DataGrid1, so columns 0, 2, 4 and any
    ''' index above 7 keep their current headers in every language.
    ''' </summary>
    Public Sub TraduciFormDataGrid_e_finanziatori()


        ' Each assignment is independent, so if one fails (for example a grid with fewer than 8
        ' columns, where Columns(7) is out of range) execution continues with the next line and
        ' the grid ends up partly relabelled instead of raising.
        On Error Resume Next


        Dim ok As Boolean = False

        ' The form name string has to match the one TreatForms.IsLd is keyed on; when it returns
        ' False the routine exits before touching any column.
        ok = TreatForms.IsLd("e_finanziatori")
        If ok = False Then Exit Sub

        ' Only the four exact codes listed have their own branch; any other value, including an
        ' empty string, falls to Case Else.
        Select Case Id_LinguaClient
            Case "EN"

                e_finanziatori.DataGrid1.Columns(1).HeaderText = "Donor"
                e_finanziatori.DataGrid1.Columns(3).HeaderText = "Sectors"
                e_finanziatori.DataGrid1.Columns(5).HeaderText = "Nickname"
                e_finanziatori.DataGrid1.Columns(6).HeaderText = "Financial Line Description"
                e_finanziatori.DataGrid1.Columns(7).HeaderText = "Donor Standard Line:"


            Case "ES"

                e_finanziatori.DataGrid1.Columns(1).HeaderText = "Donante"
                e_finanziatori.DataGrid1.Columns(3).HeaderText = "Sectores"
                e_finanziatori.DataGrid1.Columns(5).HeaderText = "Apodo"
                e_finanziatori.DataGrid1.Columns(6).HeaderText = "Descripción Línea Financiera"
                e_finanziatori.DataGrid1.Columns(7).HeaderText = "Donantes Línea estándar:"

            Case "PO"

                e_finanziatori.DataGrid1.Columns(1).HeaderText = "Financista"
                e_finanziatori.DataGrid1.Columns(3).HeaderText = "Setor"
                e_finanziatori.DataGrid1.Columns(5).HeaderText = "Abreviatura"
                e_finanziatori.DataGrid1.Columns(6).HeaderText = "Descrição Linha Financeiro"
                e_finanziatori.DataGrid1.Columns(7).HeaderText = "Número da linha financeira:"

            Case "FR"
                e_finanziatori.DataGrid1.Columns(1).HeaderText = "Financier"
                e_finanziatori.DataGrid1.Columns(3).HeaderText = "Secteur"
                e_finanziatori.DataGrid1.Columns(5).HeaderText = "Abréviation"
                e_finanziatori.DataGrid1.Columns(6).HeaderText = "Description Ligne financière"
                e_finanziatori.DataGrid1.Columns(7).HeaderText = "Nombre financiers en ligne:"

            ' The fallback branch writes the Italian captions, so it is also what an unset or
            ' unrecognised language code produces.
            Case Else
                e_finanziatori.DataGrid1.Columns(1).HeaderText = "Finanziatore"
                e_finanziatori.DataGrid1.Columns(3).HeaderText = "Settore"
                e_finanziatori.DataGrid1.Columns(5).HeaderText = "Sigla abbreviata"
                e_finanziatori.DataGrid1.Columns(6).HeaderText = "Descrizione Linea Finanziaria"
                e_finanziatori.DataGrid1.Columns(7).HeaderText = "Numero Linea Finanziaria:"


        End Select



    End Sub
    ''' <summary>
    ''' Relabels two grids on ElaboraBudgetFisso: columns 5 to 10 of DataGrid1 and columns 1, 2 and
    ''' 4 to 9 of DataGrid2. DataGrid1 columns 0 to 4 and DataGrid2 columns 0 and 3 keep their
    ''' existing headers.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ElaboraBudgetFisso()


        ' With resume-next, a failing index on DataGrid1 (say Columns(10) missing) skips only that
        ' assignment, and DataGrid2 is still labelled afterwards.
        On Error Resume Next


        Dim ok As Boolean = False

        ' Same guard as the other routine, keyed on this form's name; nothing is changed when IsLd
        ' returns False.
        ok = TreatForms.IsLd("ElaboraBudgetFisso")
        If ok = False Then Exit Sub

        Select Case Id_LinguaClient
            Case "EN"
                ' The order of column indexes does not matter because every line writes a
                ' different header independently; writing the same caption twice leaves the same
                ' final text.
                ElaboraBudgetFisso.DataGrid1.Columns(10).HeaderText = "New   Debit Note"
                ElaboraBudgetFisso.DataGrid1.Columns(5).HeaderText = "Charges   shared"
                ElaboraBudgetFisso.DataGrid1.Columns(6).HeaderText = "Charges   Entered"
                ElaboraBudgetFisso.DataGrid1.Columns(7).HeaderText = "Charges  lump sum  entered"
                ElaboraBudgetFisso.DataGrid1.Columns(7).HeaderText = "Charges  lump sum  entered"
                ElaboraBudgetFisso.DataGrid1.Columns(8).HeaderText = "Total   Package"
                ElaboraBudgetFisso.DataGrid1.Columns(9).HeaderText = "Debit   Note  to Print"

                ElaboraBudgetFisso.DataGrid1.Columns(9).HeaderText = "Debit   Note  to Print"


                ' DataGrid2 captions follow DataGrid1 in the same branch, so both grids always
                ' switch to the same language together.
                ElaboraBudgetFisso.DataGrid2.Columns(1).HeaderText = "Project"
                ElaboraBudgetFisso.DataGrid2.Columns(2).HeaderText = "DN Nr."
                ElaboraBudgetFisso.DataGrid2.Columns(4).HeaderText = "Budget Ltem"
                ElaboraBudgetFisso.DataGrid2.Columns(5).HeaderText = "Date Note"
                ElaboraBudgetFisso.DataGrid2.Columns(6).HeaderText = "Lumpsum  package"
                ' ChrW(160) is the Unicode non-breaking space; the caption built here is
                ' "Taxable", NBSP, two ordinary spaces, NBSP, "Lump sum". Unlike the ordinary
                ' spaces, the NBSP characters are not line-break opportunities.
                ElaboraBudgetFisso.DataGrid2.Columns(7).HeaderText = "Taxable" + ChrW(160) + "  " + ChrW(160) + "Lump sum"
                ElaboraBudgetFisso.DataGrid2.Columns(8).HeaderText = "Amount"
                ElaboraBudgetFisso.DataGrid2.Columns(9).HeaderText = "Description"


            ' The Spanish branch sets the same column indexes on both grids as the English one, so
            ' switching between them leaves no header from the previous language on a listed
            ' column.
            Case "ES"
                ElaboraBudgetFisso.DataGrid1.Columns(10).HeaderText = "Nueva   Nota débito"
                ElaboraBudgetFisso.DataGrid1.Columns(5).HeaderText = "Cargos   Reponerse"
                ElaboraBudgetFisso.DataGrid1.Columns(6).HeaderText = "Cargos   reg."
                ElaboraBudgetFisso.DataGrid1.Columns(7).HeaderText = "Cargos forfait  Reg."
                ElaboraBudgetFisso.DataGrid1.Columns(7).HeaderText = "Cargos forfait  Reg."
                ElaboraBudgetFisso.DataGrid1.Columns(8).HeaderText = "Total   dpaquete"
                ElaboraBudgetFisso.DataGrid1.Columns(9).HeaderText = "Nota   imprimir"


                ElaboraBudgetFisso.DataGrid2.Columns(1).HeaderText = "Proyecto"
                ElaboraBudgetFisso.DataGrid2.Columns(2).HeaderText = "N Nota"
                ElaboraBudgetFisso.DataGrid2.Columns(4).HeaderText = "Rubro"
                ElaboraBudgetFisso.DataGrid2.Columns(5).HeaderText = "Fecha Nota"
                ElaboraBudgetFisso.DataGrid2.Columns(6).HeaderText = "Paquete   lumpsum"
                ElaboraBudgetFisso.DataGrid2.Columns(7).HeaderText = "Suma global   imponible"
                ElaboraBudgetFisso.DataGrid2.Columns(8).HeaderText = "Importe"
                ElaboraBudgetFisso.DataGrid2.Columns(9).HeaderText = "Descripción"

            ' The Portuguese branch covers the same DataGrid1 and DataGrid2 indexes as the other
            ' branches.
            Case "PO"
                ElaboraBudgetFisso.DataGrid1.Columns(10).HeaderText = "Novo   Nota de Débito"
                ElaboraBudgetFisso.DataGrid1.Columns(5).HeaderText = "Despesas   Recuperate"
                ElaboraBudgetFisso.DataGrid1.Columns(6).HeaderText = "Despesas   Reg"
                ElaboraBudgetFisso.DataGrid1.Columns(7).HeaderText = "Despesas forfait  Reg."
                ElaboraBudgetFisso.DataGrid1.Columns(7).HeaderText = "Despesas forfait  Reg."
                ElaboraBudgetFisso.DataGrid1.Columns(8).HeaderText = "Pacote   Total"
                ElaboraBudgetFisso.DataGrid1.Columns(9).HeaderText = "Debit Nota  para Imprimir"
                ElaboraBudgetFisso.DataGrid1.Columns(9).HeaderText = "Debit Nota  para Imprimir"


                ElaboraBudgetFisso.DataGrid2.Columns(1).HeaderText = "Projeto"
                ElaboraBudgetFisso.DataGrid2.Columns(2).HeaderText = "N Nota"
                ElaboraBudgetFisso.DataGrid2.Columns(4).HeaderText = "Rubrica orçamental"
                ElaboraBudgetFisso.DataGrid2.Columns(5).HeaderText = "Data Nota"
                ElaboraBudgetFisso.DataGrid2.Columns(6).HeaderText = "Pacote   Lumpsum"
                ElaboraBudgetFisso.DataGrid2.Columns(7).HeaderText = "Montante fixo   tributável"
                ElaboraBudgetFisso.DataGrid2.Columns(8).HeaderText = "Valor"
                ElaboraBudgetFisso.DataGrid2.Columns(9).HeaderText = "Descrição"


            ' The French branch covers the same indexes as well; the only difference is that it
            ' writes each caption once.
            Case "FR"
                ElaboraBudgetFisso.DataGrid1.Columns(10).HeaderText = "Nouveau   note de débit"
                ElaboraBudgetFisso.DataGrid1.Columns(5).HeaderText = "Charges   récupérer"
                ElaboraBudgetFisso.DataGrid1.Columns(6).HeaderText = "Charges   registré"
                ElaboraBudgetFisso.DataGrid1.Columns(7).HeaderText = "Charges forfait  Registré"
                ElaboraBudgetFisso.DataGrid1.Columns(7).HeaderText = "Charges forfait  Registré"
                ElaboraBudgetFisso.DataGrid1.Columns(8).HeaderText = "Total   l'offre"
                ElaboraBudgetFisso.DataGrid1.Columns(9).HeaderText = "Debit   à Imprimer"


                ElaboraBudgetFisso.DataGrid2.Columns(1).HeaderText = "Projet"
                ElaboraBudgetFisso.DataGrid2.Columns(2).HeaderText = "N Nota"
                ElaboraBudgetFisso.DataGrid2.Columns(4).HeaderText = "Poste budgétaire"
                ElaboraBudgetFisso.DataGrid2.Columns(5).HeaderText = "Date Note"
                ElaboraBudgetFisso.DataGrid2.Columns(6).HeaderText = "Forfait   Lumpsum"
                ElaboraBudgetFisso.DataGrid2.Columns(7).HeaderText = "Imposable   forfaitaire"
                ElaboraBudgetFisso.DataGrid2.Columns(8).HeaderText = "Montant"
                ElaboraBudgetFisso.DataGrid2.Columns(9).HeaderText = "Description"

            ' The Italian fallback builds several captions with ChrW(160), mixing non-breaking and
            ' ordinary spaces between the words, for example "Spese", NBSP, NBSP, two spaces,
            ' "Recuperate" for column 5.
            Case Else
                ElaboraBudgetFisso.DataGrid1.Columns(10).HeaderText = "Note   da Aggiungere"
                ElaboraBudgetFisso.DataGrid1.Columns(10).HeaderText = "Note   da Aggiungere"
                ElaboraBudgetFisso.DataGrid1.Columns(5).HeaderText = "Spese" + ChrW(160) + ChrW(160) + "  Recuperate"
                ElaboraBudgetFisso.DataGrid1.Columns(6).HeaderText = "Spese" + ChrW(160) + "  Registrate"
                ElaboraBudgetFisso.DataGrid1.Columns(7).HeaderText = "Spese Forfait  Registrate"
                ElaboraBudgetFisso.DataGrid1.Columns(7).HeaderText = "Spese Forfait  Registrate"
                ElaboraBudgetFisso.DataGrid1.Columns(8).HeaderText = "Totale" + ChrW(160) + "  Forfait"
                ElaboraBudgetFisso.DataGrid1.Columns(9).HeaderText = "Note   da Stampare"
                ElaboraBudgetFisso.DataGrid1.Columns(9).HeaderText = "Note   da Stampare"


                ' The DataGrid2 indexes here match the other branches: 1, 2 and 4 to 9, with
                ' column 3 left unchanged.
                ElaboraBudgetFisso.DataGrid2.Columns(1).HeaderText = "Progetto"
                ElaboraBudgetFisso.DataGrid2.Columns(2).HeaderText = "N.Nota"
                ElaboraBudgetFisso.DataGrid2.Columns(4).HeaderText = "Budget Line"
                ElaboraBudgetFisso.DataGrid2.Columns(5).HeaderText = "Data Nota"
                ElaboraBudgetFisso.DataGrid2.Columns(6).HeaderText = "Quota" + ChrW(160) + "  " + ChrW(160) + "forfait"
                ElaboraBudgetFisso.DataGrid2.Columns(7).HeaderText = "Imponibile" + ChrW(160) + "  " + ChrW(160) + "forfait"
                ElaboraBudgetFisso.DataGrid2.Columns(8).HeaderText = "Importo"
                ElaboraBudgetFisso.DataGrid2.Columns(9).HeaderText = "Descrizione"

        End Select


    End Sub

End Module
