' Relabels the column headers of four forms' data grids in the language held by Id_LinguaClient,
' with one public Sub per form. Each Sub first passes its form's name to IsLd and returns at once
' when that gives False. Otherwise a Select Case on the language code picks one block of fixed
' header strings: "EN", "ES", "PO" and "FR" are matched explicitly, and every other value,
' including an empty one, falls through to the Italian texts. Only the listed column indexes are
' written, so every other column keeps whatever header it already had. The Subs share no state
' beyond the forms and the language variable, so they can be called in any order. Each one only
' takes effect once its grid's columns exist.
Partial Module TraduciPFormsCondDG_14
    ''' <summary>
    ''' Writes the headers of columns 4, 6, 7, 8, 9 and 18 of ChiusuraPatrimonialiC.DataGrid1.
    ''' TraduciFormDataGrid_ChiusuraPatrimonialiCAuto writes the same texts to the same indexes and
    ''' adds column 20. To keep the two grids labelled alike, a text changed here has to be changed
    ''' there as well.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ChiusuraPatrimonialiC()
        'dichiarazioni per gestire la form ChiusuraPatrimonialiC

        On Error Resume Next

        ' On Error Resume Next is already in force here. A failing assignment, such as an index
        ' beyond the grid's column count, is skipped and the next line still runs. A missing
        ' column therefore leaves only its own header unchanged, and the caller is never told.
        ' When IsLd returns False, no header is touched at all.
        If IsLd("ChiusuraPatrimonialiC") = False Then Exit Sub

        '*************************************************************
        'GRID su MAPPATURA
        Select Case Id_LinguaClient
            '****1 -->  INGLESE*****************************'
            Case "EN"

                ' Example: with Id_LinguaClient = "EN", column 18 becomes "Project" and column 4
                ' becomes "Close". The debit/credit pair appears twice, once in columns 6-7 and
                ' again in columns 8-9.
                With ChiusuraPatrimonialiC
                    .DataGrid1.Columns(18).HeaderText = "Project"
                    .DataGrid1.Columns(4).HeaderText = "Close"
                    .DataGrid1.Columns(6).HeaderText = "D Balance Cur"
                    .DataGrid1.Columns(7).HeaderText = "C Balance Curr"
                    .DataGrid1.Columns(8).HeaderText = "Balance D"
                    .DataGrid1.Columns(8).HeaderText = "Balance D"
                    .DataGrid1.Columns(9).HeaderText = "Balance C"
                    .DataGrid1.Columns(9).HeaderText = "Balance C"
                End With

                '****2 ---> SPAGNOLO**********************************
            Case "ES"
                ' Spanish branch. It uses the same column indexes as every other branch, so only
                ' the strings differ.
                With ChiusuraPatrimonialiC
                    .DataGrid1.Columns(18).HeaderText = "Proyecto"
                    .DataGrid1.Columns(4).HeaderText = "Cerrar"
                    .DataGrid1.Columns(6).HeaderText = "Equilibrar Val D"
                    .DataGrid1.Columns(7).HeaderText = "Un equilibrio Val"
                    .DataGrid1.Columns(8).HeaderText = "Equilibrio D"
                    .DataGrid1.Columns(8).HeaderText = "Equilibrio D"
                    .DataGrid1.Columns(9).HeaderText = "Equilibrio C"
                    .DataGrid1.Columns(9).HeaderText = "Equilibrio C"

                End With

                '****3 ---> PORTOGHESE*******************************
            Case "PO"

                ' The code "PO" selects the Portuguese texts. A grid shown with this code gets
                ' "Próximo" in column 4.
                With ChiusuraPatrimonialiC
                    .DataGrid1.Columns(18).HeaderText = "Projeto"
                    .DataGrid1.Columns(4).HeaderText = "Próximo"
                    .DataGrid1.Columns(6).HeaderText = "Equilibrar Val D"
                    .DataGrid1.Columns(7).HeaderText = "Um balanço Val"
                    .DataGrid1.Columns(8).HeaderText = "Balanço D"
                    .DataGrid1.Columns(8).HeaderText = "Balanço D"
                    .DataGrid1.Columns(9).HeaderText = "Equilíbrio C"
                    .DataGrid1.Columns(9).HeaderText = "Equilíbrio C"

                End With

                '****4 ----> FRANCESE*******************************'
            Case "FR"

                ' French branch. With "FR", column 4 reads "Fermer" and columns 8-9 read "Solde D"
                ' and "Solde C".
                With ChiusuraPatrimonialiC
                    .DataGrid1.Columns(18).HeaderText = "Projet"
                    .DataGrid1.Columns(4).HeaderText = "Fermer"
                    .DataGrid1.Columns(6).HeaderText = "Équilibrer Val D"
                    .DataGrid1.Columns(7).HeaderText = "Un équilibre Val"
                    .DataGrid1.Columns(8).HeaderText = "Solde D"
                    .DataGrid1.Columns(8).HeaderText = "Solde D"
                    .DataGrid1.Columns(9).HeaderText = "Solde C"
                    .DataGrid1.Columns(9).HeaderText = "Solde C"

                End With
            ' Any code not matched above lands here, so a language added without its own Case
            ' still gets the Italian headers rather than being left unlabelled.
            Case Else

                'ITALIANO

                With ChiusuraPatrimonialiC
                    .DataGrid1.Columns(18).HeaderText = "Progetto"
                    .DataGrid1.Columns(4).HeaderText = "Chiudi"
                    ' The Italian texts tag columns 6-7 with "Val" and columns 8-9 with "€". This
                    ' is the only branch whose headers carry the euro sign.
                    .DataGrid1.Columns(6).HeaderText = "Saldo D Val"
                    .DataGrid1.Columns(7).HeaderText = "Saldo A Val"
                    .DataGrid1.Columns(8).HeaderText = "Saldo D €"
                    .DataGrid1.Columns(8).HeaderText = "Saldo D €"
                    .DataGrid1.Columns(9).HeaderText = "Saldo A €"
                    .DataGrid1.Columns(9).HeaderText = "Saldo A €"
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Handles ChiusuraPatrimonialiCAuto.DataGrid1 the same way as the Sub above. The one
    ''' difference is that column 20 also receives the project header.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ChiusuraPatrimonialiCAuto()
        'dichiarazioni per gestire la form ChiusuraPatrimonialiCAuto

        On Error Resume Next
        ' The exit test is the same as in the first Sub but uses this form's own name string.
        ' Errors from here on are trapped by the Resume Next set just above.
        If IsLd("ChiusuraPatrimonialiCAuto") = False Then Exit Sub
        '*************************************************************
        'GRID su MAPPATURA
        Select Case Id_LinguaClient
            '****1 -->  INGLESE*****************************'
            Case "EN"

                With ChiusuraPatrimonialiCAuto
                    .DataGrid1.Columns(18).HeaderText = "Project"
                    ' In every language branch, column 20 gets exactly the same text as column 18,
                    ' so the two columns show identical headers.
                    .DataGrid1.Columns(20).HeaderText = "Project"
                    .DataGrid1.Columns(4).HeaderText = "Close"
                    .DataGrid1.Columns(6).HeaderText = "D Balance Cur"
                    .DataGrid1.Columns(7).HeaderText = "C Balance Curr"
                    .DataGrid1.Columns(8).HeaderText = "Balance D"
                    .DataGrid1.Columns(8).HeaderText = "Balance D"
                    .DataGrid1.Columns(9).HeaderText = "Balance C"
                    .DataGrid1.Columns(9).HeaderText = "Balance C"
                End With

                '****2 ---> SPAGNOLO**********************************
            Case "ES"
                ' Spanish texts, identical to the ones the first Sub writes for columns 4, 6-9 and
                ' 18.
                With ChiusuraPatrimonialiCAuto
                    .DataGrid1.Columns(18).HeaderText = "Proyecto"
                    .DataGrid1.Columns(20).HeaderText = "Proyecto"
                    .DataGrid1.Columns(4).HeaderText = "Cerrar"
                    .DataGrid1.Columns(6).HeaderText = "Equilibrar Val D"
                    .DataGrid1.Columns(7).HeaderText = "Un equilibrio Val"
                    .DataGrid1.Columns(8).HeaderText = "Equilibrio D"
                    .DataGrid1.Columns(8).HeaderText = "Equilibrio D"
                    .DataGrid1.Columns(9).HeaderText = "Equilibrio C"
                    .DataGrid1.Columns(9).HeaderText = "Equilibrio C"

                End With

                '****3 ---> PORTOGHESE*******************************
            Case "PO"

                With ChiusuraPatrimonialiCAuto
                    .DataGrid1.Columns(18).HeaderText = "Projeto"
                    .DataGrid1.Columns(20).HeaderText = "Projeto"
                    .DataGrid1.Columns(4).HeaderText = "Próximo"
                    .DataGrid1.Columns(6).HeaderText = "Equilibrar Val D"
                    .DataGrid1.Columns(7).HeaderText = "Um balanço Val"
                    .DataGrid1.Columns(8).HeaderText = "Balanço D"
                    .DataGrid1.Columns(8).HeaderText = "Balanço D"
                    .DataGrid1.Columns(9).HeaderText = "Equilíbrio C"
                    .DataGrid1.Columns(9).HeaderText = "Equilíbrio C"

                End With

                '****4 ----> FRANCESE*******************************'
            Case "FR"

                With ChiusuraPatrimonialiCAuto
                    .DataGrid1.Columns(18).HeaderText = "Projet"
                    .DataGrid1.Columns(20).HeaderText = "Projet"
                    .DataGrid1.Columns(4).HeaderText = "Fermer"
                    .DataGrid1.Columns(6).HeaderText = "Équilibrer Val D"
                    .DataGrid1.Columns(7).HeaderText = "Un équilibre Val"
                    .DataGrid1.Columns(8).HeaderText = "Solde D"
                    .DataGrid1.Columns(8).HeaderText = "Solde D"
                    .DataGrid1.Columns(9).HeaderText = "Solde C"
                    .DataGrid1.Columns(9).HeaderText = "Solde C"

                End With
            ' Italian fallback for every unlisted language code, including column 20.
            Case Else

                'ITALIANO

                With ChiusuraPatrimonialiCAuto
                    .DataGrid1.Columns(18).HeaderText = "Progetto"
                    .DataGrid1.Columns(20).HeaderText = "Progetto"
                    .DataGrid1.Columns(4).HeaderText = "Chiudi"
                    .DataGrid1.Columns(6).HeaderText = "Saldo D Val"
                    .DataGrid1.Columns(7).HeaderText = "Saldo A Val"
                    .DataGrid1.Columns(8).HeaderText = "Saldo D €"
                    .DataGrid1.Columns(8).HeaderText = "Saldo D €"
                    .DataGrid1.Columns(9).HeaderText = "Saldo A €"
                    .DataGrid1.Columns(9).HeaderText = "Saldo A €"
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Targets DataGrid5 rather than DataGrid1 and writes columns 1, 2, 4, 5 and 6. Column 0,
    ''' column 3 and anything beyond column 6 keep their existing headers.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ChiusuraProgettiUltima()
        'dichiarazioni per gestire la form ChiusuraProgettiUltima

        On Error Resume Next

        ' When IsLd returns False for this form's name, the Sub leaves before any DataGrid5 header
        ' is written.
        If IsLd("ChiusuraProgettiUltima") = False Then Exit Sub

        '*************************************************************
        'GRID su MAPPATURA
        Select Case Id_LinguaClient
            '****1 -->  INGLESE*****************************'
            Case "EN"

                With ChiusuraProgettiUltima
                    .DataGrid5.Columns(1).HeaderText = "Budget Ltem"
                    .DataGrid5.Columns(2).HeaderText = "Description"
                    .DataGrid5.Columns(4).HeaderText = "Expend."
                    ' The gaps inside "Quote   Partners" and "Quote   Own" are runs of three
                    ' ordinary spaces. The other non-Italian branches pad the same way, while the
                    ' Italian branch builds its gap from different characters.
                    .DataGrid5.Columns(5).HeaderText = "Quote   Partners"
                    .DataGrid5.Columns(6).HeaderText = "Quote   Own"

                End With

                '****2 ---> SPAGNOLO**********************************
            Case "ES"
                ' The Spanish texts for columns 5 and 6 keep the same three-space padding as the
                ' English ones.
                With ChiusuraProgettiUltima
                    .DataGrid5.Columns(1).HeaderText = "Rubro"
                    .DataGrid5.Columns(2).HeaderText = "Descripción"
                    .DataGrid5.Columns(4).HeaderText = "Gastos Local"
                    .DataGrid5.Columns(5).HeaderText = "Cita   Partners"
                    .DataGrid5.Columns(6).HeaderText = "Acciones   propias"
                End With

                '****3 ---> PORTOGHESE*******************************
            Case "PO"

                With ChiusuraProgettiUltima
                    .DataGrid5.Columns(1).HeaderText = "Rubrica orçamental"
                    .DataGrid5.Columns(2).HeaderText = "Descrição"
                    .DataGrid5.Columns(4).HeaderText = "Despesas Loco"
                    .DataGrid5.Columns(5).HeaderText = "Citar   Partners"
                    .DataGrid5.Columns(6).HeaderText = "Acções   próprias"
                End With

                '****4 ----> FRANCESE*******************************'
            Case "FR"

                With ChiusuraProgettiUltima
                    .DataGrid5.Columns(1).HeaderText = "Poste budgétaire"
                    .DataGrid5.Columns(2).HeaderText = "Description"
                    .DataGrid5.Columns(4).HeaderText = "Dépenses Loco"
                    .DataGrid5.Columns(5).HeaderText = "Citer   Partenaires"
                    .DataGrid5.Columns(6).HeaderText = "Actions   propres"


                End With
            ' In the Italian branch, column 1 reads "Budget Line" and column 6 ends in "ONG".
            ' These texts differ from the translated ones above, so changes to these two columns
            ' do not carry across branches.
            Case Else

                'ITALIANO

                With ChiusuraProgettiUltima
                    .DataGrid5.Columns(1).HeaderText = "Budget Line"
                    .DataGrid5.Columns(2).HeaderText = "Descrizione"
                    .DataGrid5.Columns(4).HeaderText = "Spese"
                    ' ChrW(160) is the Unicode no-break space. The gap after "Quota" is space, two
                    ' no-break spaces, two spaces and one no-break space, six characters in all,
                    ' before "Partners".
                    .DataGrid5.Columns(5).HeaderText = "Quota " & ChrW(160) & ChrW(160) & "  " & ChrW(160) & "Partners"
                    ' Same construction as column 5, but with three no-break spaces at the end,
                    ' making an eight-character gap before "ONG".
                    .DataGrid5.Columns(6).HeaderText = "Quota " & ChrW(160) & ChrW(160) & "  " & ChrW(160) & ChrW(160) & ChrW(160) & "ONG"


                End With
        End Select

    End Sub
    ''' <summary>
    ''' Labels Classificazione_coge.DataGrid1, writing columns 1 to 6, 9 and 13. Several columns
    ''' share the same text within a language. In Italian, columns 1 and 4 read "Mastro", 2 and 5
    ''' read "Conto", and 3 and 6 read "Sottoconto". In English, columns 1, 2, 4 and 5 all read
    ''' "Account".
    ''' </summary>
    Public Sub TraduciFormDataGrid_classificazione_coge()

        ' Because the trap is set before the IsLd call, an error raised while checking the form is
        ' also caught instead of reaching the caller.
        On Error Resume Next

        If IsLd("classificazione_coge") = False Then Exit Sub

        '*************************************************************
        'GRID su MAPPATURA
        Select Case Id_LinguaClient
            '****1 -->  INGLESE*****************************'
            Case "EN"

                ' Column 13 is written between columns 1 and 2. Each assignment sets only its own
                ' column's header, so the order of these lines does not change the result.
                With Classificazione_coge
                    .DataGrid1.Columns(1).HeaderText = "Account"
                    .DataGrid1.Columns(13).HeaderText = "Kind"
                    .DataGrid1.Columns(2).HeaderText = "Account"
                    .DataGrid1.Columns(3).HeaderText = "Sub-Account"
                    .DataGrid1.Columns(4).HeaderText = "Account"
                    .DataGrid1.Columns(5).HeaderText = "Account"
                    .DataGrid1.Columns(6).HeaderText = "Sub-Account"
                    ' Column 9 receives "IV Cee" in every branch, so it is the one header that
                    ' reads the same in all languages.
                    .DataGrid1.Columns(9).HeaderText = "IV Cee"

                End With

                '****2 ---> SPAGNOLO**********************************
            Case "ES"
                With Classificazione_coge
                    .DataGrid1.Columns(1).HeaderText = "Cuenta"
                    .DataGrid1.Columns(13).HeaderText = "Tipo"
                    .DataGrid1.Columns(2).HeaderText = "Cuenta"
                    .DataGrid1.Columns(3).HeaderText = "Subcuenta"
                    .DataGrid1.Columns(4).HeaderText = "Cuenta"
                    .DataGrid1.Columns(5).HeaderText = "Cuenta"
                    .DataGrid1.Columns(6).HeaderText = "Subcuenta"
                    .DataGrid1.Columns(9).HeaderText = "IV Cee"
                End With

                '****3 ---> PORTOGHESE*******************************
            Case "PO"

                ' Unlike the English and Spanish branches, Portuguese gives columns 1 and 4 a
                ' separate text, "Mestre", from the "Conta" of columns 2 and 5.
                With Classificazione_coge
                    .DataGrid1.Columns(1).HeaderText = "Mestre"
                    .DataGrid1.Columns(13).HeaderText = "Tipo"
                    .DataGrid1.Columns(2).HeaderText = "Conta"
                    .DataGrid1.Columns(3).HeaderText = "Subconta"
                    .DataGrid1.Columns(4).HeaderText = "Mestre"
                    .DataGrid1.Columns(5).HeaderText = "Conta"
                    .DataGrid1.Columns(6).HeaderText = "Subconta"
                    .DataGrid1.Columns(9).HeaderText = "IV Cee"

                End With

                '****4 ----> FRANCESE*******************************'
            Case "FR"

                ' French follows the same split, with "Maître" for columns 1 and 4, "Compte" for
                ' columns 2 and 5, and "Subaccount" for columns 3 and 6.
                With Classificazione_coge
                    .DataGrid1.Columns(1).HeaderText = "Maître"
                    .DataGrid1.Columns(13).HeaderText = "Types"
                    .DataGrid1.Columns(2).HeaderText = "Compte"
                    .DataGrid1.Columns(3).HeaderText = "Subaccount"
                    .DataGrid1.Columns(4).HeaderText = "Maître"
                    .DataGrid1.Columns(5).HeaderText = "Compte"
                    .DataGrid1.Columns(6).HeaderText = "Subaccount"
                    .DataGrid1.Columns(9).HeaderText = "IV Cee"

                End With
            ' Unlisted language codes fall back to the Italian accounting terms below.
            Case Else

                'ITALIANO

                With Classificazione_coge
                    ' Example: with an empty Id_LinguaClient, this branch runs, so columns 1 and 4
                    ' show "Mastro" and column 13 shows "Tipo".
                    .DataGrid1.Columns(1).HeaderText = "Mastro"
                    .DataGrid1.Columns(13).HeaderText = "Tipo"

                    .DataGrid1.Columns(2).HeaderText = "Conto"
                    .DataGrid1.Columns(3).HeaderText = "Sottoconto"

                    .DataGrid1.Columns(4).HeaderText = "Mastro"

                    .DataGrid1.Columns(5).HeaderText = "Conto"
                    .DataGrid1.Columns(6).HeaderText = "Sottoconto"
                    .DataGrid1.Columns(9).HeaderText = "IV Cee"
                End With
        End Select

    End Sub
End Module
