' Sets the column header captions of the data grids on four forms to match the client language
' code held in Id_LinguaClient. Each public Sub handles one form: it returns early when IsLd gives
' False for that form's name, then picks a branch for "EN", "ES", "PO" or "FR", with Case Else
' writing Italian captions, and assigns HeaderText by fixed column index. The methods share no
' state beyond reading Id_LinguaClient, so they can run in any order and can be repeated, each
' call simply overwriting the captions. Errors are suppressed in every method, so a failing
' assignment is skipped and the remaining assignments still run.
Partial Module TraduciPFormsCondDG_14

    ''' <summary>
    ''' Captions the 31 columns from index 1 to 31 of ric_anagrafica.DataGrid1; index 0 is never
    ''' assigned here, so whatever header that column already has is left unchanged. Every language
    ''' branch writes the same set of indexes, and each index keeps one meaning in all of them. For
    ''' example, index 6 gets "POSTAL CODE", "CÓDIGO POSTAL" or "CAP" depending on the branch. A
    ''' column added to or moved in the grid must therefore be updated in all five branches at the
    ''' same index.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ric_anagrafica()

        ' With Resume Next active, a failing HeaderText assignment (for instance an index past the
        ' grid's column count) does not raise to the caller. Execution just moves on to the next
        ' line, so the later columns still get their captions and the method ends normally.
        On Error Resume Next

        ' The grid is only touched when IsLd returns something other than False for this exact
        ' form name. The string must match the one IsLd expects for this form.
        If IsLd("ric_anagrafica") = False Then Exit Sub

        ' Matching is on the exact code text. Any value other than the four listed codes,
        ' including Nothing, falls through to Case Else and gets the Italian captions. For
        ' example, "FR" sets index 8 to "Numéro de TVA", while a code such as "DE" reaches Case
        ' Else and sets it to "Partita Iva".
        Select Case Id_LinguaClient

            Case "EN"

                ric_anagrafica.DataGrid1.Columns(1).HeaderText = "Company Name"
                ric_anagrafica.DataGrid1.Columns(2).HeaderText = "Badge"
                ric_anagrafica.DataGrid1.Columns(3).HeaderText = "Address"
                ric_anagrafica.DataGrid1.Columns(4).HeaderText = "City"
                ric_anagrafica.DataGrid1.Columns(5).HeaderText = "County"
                ric_anagrafica.DataGrid1.Columns(6).HeaderText = "POSTAL CODE"
                ric_anagrafica.DataGrid1.Columns(7).HeaderText = "Tax Code"
                ric_anagrafica.DataGrid1.Columns(8).HeaderText = "VAT number"
                ric_anagrafica.DataGrid1.Columns(9).HeaderText = "Born in"
                ric_anagrafica.DataGrid1.Columns(10).HeaderText = "County"
                ric_anagrafica.DataGrid1.Columns(11).HeaderText = "At"
                ric_anagrafica.DataGrid1.Columns(12).HeaderText = "State"
                ric_anagrafica.DataGrid1.Columns(13).HeaderText = "Branch"
                ric_anagrafica.DataGrid1.Columns(14).HeaderText = "Locked"
                ric_anagrafica.DataGrid1.Columns(15).HeaderText = "Sex"
                ric_anagrafica.DataGrid1.Columns(16).HeaderText = "Office phone"
                ric_anagrafica.DataGrid1.Columns(17).HeaderText = "Fax"
                ric_anagrafica.DataGrid1.Columns(18).HeaderText = "E-mail"

                ' Indexes 19 to 26 hold the bank details of the record (ABI, CAB, account, CIN,
                ' IBAN, BIC/Swift, bank name, holder). The ABI, IBAN and BIC/Swift captions are
                ' the same in every language branch.
                ric_anagrafica.DataGrid1.Columns(19).HeaderText = "ABI"
                ric_anagrafica.DataGrid1.Columns(20).HeaderText = "CAB"
                ric_anagrafica.DataGrid1.Columns(21).HeaderText = "Bank account"
                ric_anagrafica.DataGrid1.Columns(22).HeaderText = "Cin"
                ric_anagrafica.DataGrid1.Columns(23).HeaderText = "IBAN"
                ric_anagrafica.DataGrid1.Columns(24).HeaderText = "BIC/Swift"
                ric_anagrafica.DataGrid1.Columns(25).HeaderText = "Bank"
                ric_anagrafica.DataGrid1.Columns(26).HeaderText = "Accountholder"
                ric_anagrafica.DataGrid1.Columns(27).HeaderText = "Mnemo"
                ric_anagrafica.DataGrid1.Columns(28).HeaderText = "Identity card"
                ric_anagrafica.DataGrid1.Columns(29).HeaderText = "NSSF id"
                ric_anagrafica.DataGrid1.Columns(30).HeaderText = "ID WHI"
                ric_anagrafica.DataGrid1.Columns(31).HeaderText = "Project Staff"

            ' From here on, each branch repeats the English branch's index layout. Only the
            ' caption text differs, so the order of the assignments inside a branch does not
            ' affect the result.
            Case "ES"

                ric_anagrafica.DataGrid1.Columns(1).HeaderText = "Nombre"

                ric_anagrafica.DataGrid1.Columns(2).HeaderText = "BADGE"

                ric_anagrafica.DataGrid1.Columns(3).HeaderText = "Dirección"

                ric_anagrafica.DataGrid1.Columns(4).HeaderText = "Ciudad"

                ric_anagrafica.DataGrid1.Columns(5).HeaderText = "Prov."

                ric_anagrafica.DataGrid1.Columns(6).HeaderText = "CÓDIGO POSTAL"

                ric_anagrafica.DataGrid1.Columns(7).HeaderText = "Código de impuestos"

                ric_anagrafica.DataGrid1.Columns(8).HeaderText = "Numero VAT "

                ric_anagrafica.DataGrid1.Columns(9).HeaderText = "Nacido en"

                ric_anagrafica.DataGrid1.Columns(10).HeaderText = "Provincia"

                ric_anagrafica.DataGrid1.Columns(11).HeaderText = "LA"

                ric_anagrafica.DataGrid1.Columns(12).HeaderText = "Estado"

                ric_anagrafica.DataGrid1.Columns(13).HeaderText = "Sitio"

                ric_anagrafica.DataGrid1.Columns(14).HeaderText = "Bloqueado"

                ric_anagrafica.DataGrid1.Columns(15).HeaderText = "Sexo"

                ric_anagrafica.DataGrid1.Columns(16).HeaderText = "Telefono de oficina"

                ric_anagrafica.DataGrid1.Columns(17).HeaderText = "Fax"

                ric_anagrafica.DataGrid1.Columns(18).HeaderText = "Correo electrónico"

                ric_anagrafica.DataGrid1.Columns(19).HeaderText = "ABI"

                ric_anagrafica.DataGrid1.Columns(20).HeaderText = "CAB"

                ric_anagrafica.DataGrid1.Columns(21).HeaderText = "Cuenta bancaria"

                ric_anagrafica.DataGrid1.Columns(22).HeaderText = "CIN"

                ric_anagrafica.DataGrid1.Columns(23).HeaderText = "IBAN"

                ric_anagrafica.DataGrid1.Columns(24).HeaderText = "BIC/Swift"

                ric_anagrafica.DataGrid1.Columns(25).HeaderText = "Banco"

                ric_anagrafica.DataGrid1.Columns(26).HeaderText = "Titular de la cuenta"

                ric_anagrafica.DataGrid1.Columns(27).HeaderText = "Mnemo"

                ric_anagrafica.DataGrid1.Columns(28).HeaderText = "Tarjeta de identificación"

                ric_anagrafica.DataGrid1.Columns(29).HeaderText = "Identificación de NSSF"

                ric_anagrafica.DataGrid1.Columns(30).HeaderText = "DNI WHI"


                ric_anagrafica.DataGrid1.Columns(31).HeaderText = "El personal del proyecto"

            Case "PO"

                ric_anagrafica.DataGrid1.Columns(1).HeaderText = "Nome"

                ric_anagrafica.DataGrid1.Columns(2).HeaderText = "BADGE"

                ric_anagrafica.DataGrid1.Columns(3).HeaderText = "Endereço"

                ric_anagrafica.DataGrid1.Columns(4).HeaderText = "Cidade"

                ric_anagrafica.DataGrid1.Columns(5).HeaderText = "Prov."

                ric_anagrafica.DataGrid1.Columns(6).HeaderText = "CÓDIGO POSTAL"

                ric_anagrafica.DataGrid1.Columns(7).HeaderText = "Código fiscal"

                ric_anagrafica.DataGrid1.Columns(8).HeaderText = "Número de IVA"

                ric_anagrafica.DataGrid1.Columns(9).HeaderText = "Nascido em"

                ric_anagrafica.DataGrid1.Columns(10).HeaderText = "Prov."

                ric_anagrafica.DataGrid1.Columns(11).HeaderText = "Em"

                ric_anagrafica.DataGrid1.Columns(12).HeaderText = "Estado"

                ric_anagrafica.DataGrid1.Columns(13).HeaderText = "Filial"

                ric_anagrafica.DataGrid1.Columns(14).HeaderText = "Bloqueado"

                ric_anagrafica.DataGrid1.Columns(15).HeaderText = "Sexo"

                ric_anagrafica.DataGrid1.Columns(16).HeaderText = "Telefone do escritório"

                ric_anagrafica.DataGrid1.Columns(17).HeaderText = "Fax"

                ric_anagrafica.DataGrid1.Columns(18).HeaderText = "E-mail"

                ric_anagrafica.DataGrid1.Columns(19).HeaderText = "ABI"

                ric_anagrafica.DataGrid1.Columns(20).HeaderText = "CAB"

                ric_anagrafica.DataGrid1.Columns(21).HeaderText = "Conta bancária"

                ric_anagrafica.DataGrid1.Columns(22).HeaderText = "CIN"

                ric_anagrafica.DataGrid1.Columns(23).HeaderText = "IBAN"

                ric_anagrafica.DataGrid1.Columns(24).HeaderText = "BIC/Swift"

                ric_anagrafica.DataGrid1.Columns(25).HeaderText = "Banco"

                ric_anagrafica.DataGrid1.Columns(26).HeaderText = "Titular da conta"

                ric_anagrafica.DataGrid1.Columns(27).HeaderText = "Mnemo"

                ric_anagrafica.DataGrid1.Columns(28).HeaderText = "Carteira de identidade"

                ric_anagrafica.DataGrid1.Columns(29).HeaderText = "Identificação NSSF"

                ric_anagrafica.DataGrid1.Columns(30).HeaderText = "ID WHI"


                ric_anagrafica.DataGrid1.Columns(31).HeaderText = "Pessoal do projeto"

            Case "FR"

                ric_anagrafica.DataGrid1.Columns(1).HeaderText = "Nom de l'entreprise"

                ric_anagrafica.DataGrid1.Columns(2).HeaderText = "Insignes"

                ric_anagrafica.DataGrid1.Columns(3).HeaderText = "Adresse"

                ric_anagrafica.DataGrid1.Columns(4).HeaderText = "Ville"

                ric_anagrafica.DataGrid1.Columns(5).HeaderText = "Pro."

                ric_anagrafica.DataGrid1.Columns(6).HeaderText = "CAP"

                ric_anagrafica.DataGrid1.Columns(7).HeaderText = "Code fiscal"

                ric_anagrafica.DataGrid1.Columns(8).HeaderText = "Numéro de TVA"

                ric_anagrafica.DataGrid1.Columns(9).HeaderText = "Né en"

                ric_anagrafica.DataGrid1.Columns(10).HeaderText = "Prov."

                ric_anagrafica.DataGrid1.Columns(11).HeaderText = "LA"

                ric_anagrafica.DataGrid1.Columns(12).HeaderText = "L'état"

                ric_anagrafica.DataGrid1.Columns(13).HeaderText = "Placer"

                ric_anagrafica.DataGrid1.Columns(14).HeaderText = "Verrouillé"

                ric_anagrafica.DataGrid1.Columns(15).HeaderText = "Sexe"

                ric_anagrafica.DataGrid1.Columns(16).HeaderText = "Téléphone de bureau"

                ric_anagrafica.DataGrid1.Columns(17).HeaderText = "Fax"

                ric_anagrafica.DataGrid1.Columns(18).HeaderText = "E-mail"

                ric_anagrafica.DataGrid1.Columns(19).HeaderText = "ABI"

                ric_anagrafica.DataGrid1.Columns(20).HeaderText = "TAXI"

                ric_anagrafica.DataGrid1.Columns(21).HeaderText = "Compte bancaire"

                ric_anagrafica.DataGrid1.Columns(22).HeaderText = "Cin"

                ric_anagrafica.DataGrid1.Columns(23).HeaderText = "IBAN"

                ric_anagrafica.DataGrid1.Columns(24).HeaderText = "BIC/Swift"

                ric_anagrafica.DataGrid1.Columns(25).HeaderText = "Banque"

                ric_anagrafica.DataGrid1.Columns(26).HeaderText = "Titulaire de compte"

                ric_anagrafica.DataGrid1.Columns(27).HeaderText = "Mnémo"

                ric_anagrafica.DataGrid1.Columns(28).HeaderText = "Carte d'identité"

                ric_anagrafica.DataGrid1.Columns(29).HeaderText = "Identifiant NSSF"

                ric_anagrafica.DataGrid1.Columns(30).HeaderText = "ID WHI"

                ric_anagrafica.DataGrid1.Columns(31).HeaderText = "Personnel du projet"

            ' This is the default branch, and any unrecognised language code ends up here. Its
            ' captions are also the reference set for what each index holds when a new language
            ' branch is added.
            Case Else

                ric_anagrafica.DataGrid1.Columns(1).HeaderText = "Nome"

                ric_anagrafica.DataGrid1.Columns(2).HeaderText = "Badge"

                ric_anagrafica.DataGrid1.Columns(3).HeaderText = "Indirizzo"

                ric_anagrafica.DataGrid1.Columns(4).HeaderText = "Città"

                ric_anagrafica.DataGrid1.Columns(5).HeaderText = "Prov"

                ric_anagrafica.DataGrid1.Columns(6).HeaderText = "CAP"

                ric_anagrafica.DataGrid1.Columns(7).HeaderText = "Cod. Fiscale"

                ric_anagrafica.DataGrid1.Columns(8).HeaderText = "Partita Iva"

                ric_anagrafica.DataGrid1.Columns(9).HeaderText = "Nato a"

                ric_anagrafica.DataGrid1.Columns(10).HeaderText = "Prov"

                ric_anagrafica.DataGrid1.Columns(11).HeaderText = "IL"

                ric_anagrafica.DataGrid1.Columns(12).HeaderText = "Stato"

                ric_anagrafica.DataGrid1.Columns(13).HeaderText = "Sede"

                ric_anagrafica.DataGrid1.Columns(14).HeaderText = "Chiuso"

                ric_anagrafica.DataGrid1.Columns(15).HeaderText = "Sesso"

                ric_anagrafica.DataGrid1.Columns(16).HeaderText = "Tel Ufficio"

                ric_anagrafica.DataGrid1.Columns(17).HeaderText = "Fax"

                ric_anagrafica.DataGrid1.Columns(18).HeaderText = "E-Mail"

                ric_anagrafica.DataGrid1.Columns(19).HeaderText = "ABI"

                ric_anagrafica.DataGrid1.Columns(20).HeaderText = "CAB"

                ric_anagrafica.DataGrid1.Columns(21).HeaderText = "c/Corrente"

                ric_anagrafica.DataGrid1.Columns(22).HeaderText = "Cin"

                ric_anagrafica.DataGrid1.Columns(23).HeaderText = "IBAN"

                ric_anagrafica.DataGrid1.Columns(24).HeaderText = "BIC/Swift"

                ric_anagrafica.DataGrid1.Columns(25).HeaderText = "Banca"

                ric_anagrafica.DataGrid1.Columns(26).HeaderText = "Intestatario"

                ric_anagrafica.DataGrid1.Columns(27).HeaderText = "Mnemo"

                ric_anagrafica.DataGrid1.Columns(28).HeaderText = "Carta Identità"

                ric_anagrafica.DataGrid1.Columns(29).HeaderText = "Id NSSF"

                ric_anagrafica.DataGrid1.Columns(30).HeaderText = "Id WHI"

                ric_anagrafica.DataGrid1.Columns(31).HeaderText = "Staff di Prog."

        End Select

    End Sub

    ''' <summary>
    ''' Captions only column index 1 of ric_banca.DataGrid1. The guard, the error suppression and
    ''' the language selection work the same way as in TraduciFormDataGrid_ric_anagrafica, and every
    ''' other column keeps its existing header.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ric_banca()


        On Error Resume Next

        ' The early return leaves the grid's headers exactly as they were when IsLd gives False
        ' for "ric_banca".
        If IsLd("ric_banca") = False Then Exit Sub

        ' An unmatched code, or Nothing, selects the default branch. For example, Id_LinguaClient
        ' = "PO" gives "Nome", and "IT" reaches Case Else.
        Select Case Id_LinguaClient

            Case "EN"

                ric_banca.DataGrid1.Columns(1).HeaderText = "Name"

            Case "ES"

                ric_banca.DataGrid1.Columns(1).HeaderText = "Nombre"

            Case "PO"

                ric_banca.DataGrid1.Columns(1).HeaderText = "Nome"


            Case "FR"

                ric_banca.DataGrid1.Columns(1).HeaderText = "Nom"


            ' The default caption text ends with a space, so the Italian header differs from the
            ' "PO" one by that trailing character. Any code that compares header text must allow
            ' for this.
            Case Else

                ric_banca.DataGrid1.Columns(1).HeaderText = "Nome "

        End Select

    End Sub


    ''' <summary>
    ''' Captions only column index 1 of ric_Cespiti.DataGrid1, with the same five captions as
    ''' TraduciFormDataGrid_ric_banca. A change to one method's text must be made in the other as
    ''' well if the two grids are to keep the same labels.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ric_Cespiti()


        On Error Resume Next

        ' This is the same guard pattern: the name passed to IsLd must be the exact form name
        ' string this method expects.
        If IsLd("ric_Cespiti") = False Then Exit Sub

        Select Case Id_LinguaClient

            Case "EN"

                ric_Cespiti.DataGrid1.Columns(1).HeaderText = "Name"

            Case "ES"

                ric_Cespiti.DataGrid1.Columns(1).HeaderText = "Nombre"


            Case "PO"

                ric_Cespiti.DataGrid1.Columns(1).HeaderText = "Nome"


            Case "FR"

                ric_Cespiti.DataGrid1.Columns(1).HeaderText = "Nom"


            ' The default caption again carries a trailing space. Its text is identical to the
            ' default branch of TraduciFormDataGrid_ric_banca.
            Case Else

                ric_Cespiti.DataGrid1.Columns(1).HeaderText = "Nome "

        End Select

    End Sub

    ''' <summary>
    ''' Unlike the other three methods, this one starts at column index 0 and captions six
    ''' consecutive columns, 0 through 5. The existing comment in the English branch describes which
    ''' view uses columns 4 and 5. Every branch writes the same six indexes with the same meanings.
    ''' </summary>
    Public Sub TraduciFormDataGrid_RipartizioneSpese()

        On Error Resume Next

        ' Returns without changing any header when IsLd gives False for "RipartizioneSpese".
        ' Because of the Resume Next above, a grid with fewer than six columns only loses the
        ' assignments past its last index.
        If IsLd("RipartizioneSpese") = False Then Exit Sub

        ' The same four codes are matched as in the other methods, and anything else gets the
        ' Italian captions. For example, "ES" sets index 3 to "Descripción movimento", while an
        ' unlisted code sets it to "Descrizione movimento".
        Select Case Id_LinguaClient

            Case "EN"

                RipartizioneSpese.DataGrid1.Columns(0).HeaderText = "Rec. Nr."
                RipartizioneSpese.DataGrid1.Columns(1).HeaderText = "Rec. Date"
                RipartizioneSpese.DataGrid1.Columns(2).HeaderText = "Rep. Date"
                RipartizioneSpese.DataGrid1.Columns(3).HeaderText = "Description"
                ' Column 4 is the account in the financial view (the expense view hides it), and
                ' column 5 is the project in the expense view.
                RipartizioneSpese.DataGrid1.Columns(4).HeaderText = "Account"
                RipartizioneSpese.DataGrid1.Columns(5).HeaderText = "Project"

            Case "ES"

                ' The captions for indexes 0 and 2 in this branch, and in the "PO" and "FR"
                ' branches, are the same abbreviated English text as in the "EN" branch. Only
                ' indexes 1, 3, 4 and 5 change with the language.
                RipartizioneSpese.DataGrid1.Columns(0).HeaderText = "Rec. Nr."
                RipartizioneSpese.DataGrid1.Columns(1).HeaderText = "Fecha Rec."
                RipartizioneSpese.DataGrid1.Columns(2).HeaderText = "Rep.Date"
                RipartizioneSpese.DataGrid1.Columns(3).HeaderText = "Descripción movimiento"
                RipartizioneSpese.DataGrid1.Columns(4).HeaderText = "Cuenta"
                RipartizioneSpese.DataGrid1.Columns(5).HeaderText = "Proyecto"

            Case "PO"

                RipartizioneSpese.DataGrid1.Columns(0).HeaderText = "Rec. Nr."
                RipartizioneSpese.DataGrid1.Columns(1).HeaderText = "Data Rec."
                RipartizioneSpese.DataGrid1.Columns(2).HeaderText = "Rep.Date"
                RipartizioneSpese.DataGrid1.Columns(3).HeaderText = "Descrição movimento"
                RipartizioneSpese.DataGrid1.Columns(4).HeaderText = "Conta"
                RipartizioneSpese.DataGrid1.Columns(5).HeaderText = "Projeto"


            Case "FR"

                RipartizioneSpese.DataGrid1.Columns(0).HeaderText = "Rec. Nr."
                RipartizioneSpese.DataGrid1.Columns(1).HeaderText = "Date de Rec."
                RipartizioneSpese.DataGrid1.Columns(2).HeaderText = "Rep.Date"
                RipartizioneSpese.DataGrid1.Columns(3).HeaderText = "Description de mouvement"
                RipartizioneSpese.DataGrid1.Columns(4).HeaderText = "Compte"
                RipartizioneSpese.DataGrid1.Columns(5).HeaderText = "Projet"

            ' The default branch is the only one whose index 0 and 2 captions are not in the
            ' abbreviated English form. Changing the meaning of those columns therefore means
            ' editing both the English-style text in four branches and the text here.
            Case Else

                RipartizioneSpese.DataGrid1.Columns(0).HeaderText = "Nr.Reg."
                RipartizioneSpese.DataGrid1.Columns(1).HeaderText = "Data Reg."
                RipartizioneSpese.DataGrid1.Columns(2).HeaderText = "Data Rep."
                RipartizioneSpese.DataGrid1.Columns(3).HeaderText = "Descrizione movimento"
                RipartizioneSpese.DataGrid1.Columns(4).HeaderText = "Conto"
                RipartizioneSpese.DataGrid1.Columns(5).HeaderText = "Progetto"

        End Select


    End Sub


End Module
