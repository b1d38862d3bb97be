' Relabels the column headers of five data grids according to the client language code held in
' Id_LinguaClient. Each public sub handles one form. It stores a form key string and passes it to
' IsLd, returning at once when IsLd answers False. Otherwise it branches on the language code and
' writes fixed header strings to grid columns, picked by position and, in one grid, also by name.
' The codes EN, ES, PO and FR have their own branches, and any other code falls to Case Else,
' which holds the Italian labels. The subs share no state beyond the globals they read, so they
' can run in any order, each one once its form's grid columns exist.
Partial Module TraduciPFormsCondDG_14

    ''' <summary>
    ''' Sets the headers of columns 2, 4, 5, 7, 11 and 12 of DataGrid1 on
    ''' Gestionebustepagadipendenti_14, and of column 6 only in the default branch. Because the
    ''' columns are chosen by position, adding, removing or reordering grid columns means
    ''' renumbering every branch. The insertion-form sub below uses the same layout and must be
    ''' renumbered with it.
    ''' </summary>
    Public Sub TraduciFormDataGrid_gestionebustepagadipendenti()

        '--------------------------------------------------------------------------------------------
        On Error Resume Next
        Dim f As String
        ' The key handed to IsLd matches the sub's suffix. Only when IsLd returns True does any
        ' header change. Otherwise the sub exits before it reads the language code.
        f = "gestionebustepagadipendenti"
        If IsLd(f) = False Then Exit Sub

        ' Matching is on the exact string. For example, "FR" takes the French branch, while "DE"
        ' or an empty string falls to Case Else and gets the Italian headers. Lowercase "fr" also
        ' falls to Case Else, unless Option Compare Text is in effect.
        Select Case Id_LinguaClient
            Case "EN"
                ' Assignments within a branch are not in column order. Each line writes a
                ' different column, so their sequence has no effect. Column 11 takes the
                ' account-plan label and column 12 its description.
                Gestionebustepagadipendenti_14.DataGrid1.Columns(11).HeaderText = "Chart accounts"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(12).HeaderText = "Description"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(2).HeaderText = "Project"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(4).HeaderText = "Budget Ltem"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(5).HeaderText = "% Project"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(7).HeaderText = "Description"

            Case "ES"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(11).HeaderText = "Cuentas del Plan"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(12).HeaderText = "Descripción Cuenta"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(2).HeaderText = "Proyecto"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(4).HeaderText = "Rubro"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(5).HeaderText = "Proyecto%"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(7).HeaderText = "Descripción"
        
            Case "PO"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(11).HeaderText = "Plano de Contas"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(12).HeaderText = "Descrição Conta"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(2).HeaderText = "Projeto"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(4).HeaderText = "Rubrica orçamental"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(5).HeaderText = "Projeto%"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(7).HeaderText = "Descrição"
   
            Case "FR"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(11).HeaderText = "Comptes des régimes"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(12).HeaderText = "Description de compte"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(2).HeaderText = "Projet"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(4).HeaderText = "Poste budgétaire"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(5).HeaderText = "Projet%"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(7).HeaderText = "Description"

            ' Default branch, taken for every language code not matched above.
            Case Else
                Gestionebustepagadipendenti_14.DataGrid1.Columns(11).HeaderText = "Piano Conti"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(12).HeaderText = "Descrizione Conto"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(2).HeaderText = "Progetto"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(4).HeaderText = "Budget Line"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(5).HeaderText = "% Progetto"
                ' The euro-sign header for column 6 is written only here. Under EN, ES, PO or FR,
                ' column 6 keeps whatever header it already had.
                Gestionebustepagadipendenti_14.DataGrid1.Columns(6).HeaderText = "€"
                Gestionebustepagadipendenti_14.DataGrid1.Columns(7).HeaderText = "Descrizione"
        End Select
    End Sub

    ''' <summary>
    ''' Applies the same column indices and the same strings as the sub above to DataGrid1 of
    ''' Gestionebustepagadipendentiinserimento_14. A change to one sub's labels or indices has to be
    ''' mirrored in the other for the two grids to stay alike.
    ''' </summary>
    Public Sub TraduciFormDataGrid_gestionebustepagadipendentiinserimento()

        '--------------------------------------------------------------------------------------------
        On Error Resume Next
        Dim f As String
        f = "gestionebustepagadipendentiinserimento"
        ' Returns without touching the grid when IsLd answers False for this key.
        If IsLd(f) = False Then Exit Sub

        ' Same exact-string dispatch as above: an unlisted, empty or differently cased code
        ' reaches the Italian branch.
        Select Case Id_LinguaClient
            Case "EN"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(11).HeaderText = "Chart accounts"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(12).HeaderText = "Description"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(2).HeaderText = "Project"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(4).HeaderText = "Budget Ltem"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(5).HeaderText = "% Project"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(7).HeaderText = "Description"

            Case "ES"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(11).HeaderText = "Cuentas del Plan"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(12).HeaderText = "Descripción Cuenta"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(2).HeaderText = "Proyecto"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(4).HeaderText = "Rubro"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(5).HeaderText = "Proyecto%"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(7).HeaderText = "Descripción"
        
            Case "PO"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(11).HeaderText = "Plano de Contas"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(12).HeaderText = "Descrição Conta"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(2).HeaderText = "Projeto"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(4).HeaderText = "Rubrica orçamental"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(5).HeaderText = "Projeto%"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(7).HeaderText = "Descrição"
   
            Case "FR"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(11).HeaderText = "Comptes des régimes"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(12).HeaderText = "Description de compte"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(2).HeaderText = "Projet"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(4).HeaderText = "Poste budgétaire"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(5).HeaderText = "Projet%"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(7).HeaderText = "Description"

            Case Else
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(11).HeaderText = "Piano Conti"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(12).HeaderText = "Descrizione Conto"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(2).HeaderText = "Progetto"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(4).HeaderText = "Budget Line"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(5).HeaderText = "% Progetto"
                ' As in the first sub, column 6 gets the euro sign only in this default branch.
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(6).HeaderText = "€"
                Gestionebustepagadipendentiinserimento_14.DataGrid1.Columns(7).HeaderText = "Descrizione"
        End Select

    End Sub

    ''' <summary>
    ''' Labels only columns 1, 2 and 4 of DataGrid1 on I_Nota_ModificaModifica, so column 3 and all
    ''' the others keep their existing headers. The key string starts with a lowercase i and the
    ''' form reference with an uppercase I. VB resolves the reference regardless of case, but the
    ''' string reaches IsLd exactly as written.
    ''' </summary>
    Public Sub TraduciFormDataGrid_i_Nota_ModificaModifica()

        '--------------------------------------------------------------------------------------------
        On Error Resume Next
        Dim f As String
        f = "i_Nota_ModificaModifica"
        ' No header is touched unless IsLd answers True for this key.
        If IsLd(f) = False Then Exit Sub

        Select Case Id_LinguaClient
            Case "EN"
                ' The non-default branches separate the two words of each header with runs of
                ' ordinary spaces, for example three in "Nr.   Note".
                I_Nota_ModificaModifica.DataGrid1.Columns(1).HeaderText = "Nr.   Note"
                I_Nota_ModificaModifica.DataGrid1.Columns(2).HeaderText = "Registration   Date"
                I_Nota_ModificaModifica.DataGrid1.Columns(4).HeaderText = "Debitor"
  
            Case "ES"
                I_Nota_ModificaModifica.DataGrid1.Columns(1).HeaderText = "Nr.   Notas"
                I_Nota_ModificaModifica.DataGrid1.Columns(2).HeaderText = "Fechas   Inscripción"
                I_Nota_ModificaModifica.DataGrid1.Columns(4).HeaderText = "Cliente"
        
            Case "PO"
                I_Nota_ModificaModifica.DataGrid1.Columns(1).HeaderText = "Nr.   Notas"
                I_Nota_ModificaModifica.DataGrid1.Columns(2).HeaderText = "Datas  de inscrição"
                I_Nota_ModificaModifica.DataGrid1.Columns(4).HeaderText = "Cliente"
        
            Case "FR"
                I_Nota_ModificaModifica.DataGrid1.Columns(1).HeaderText = "Nr.   nota"
                I_Nota_ModificaModifica.DataGrid1.Columns(2).HeaderText = "Dates   d'inscription"
                I_Nota_ModificaModifica.DataGrid1.Columns(4).HeaderText = "Client"

            Case Else
                ' Builds the gap from ordinary spaces mixed with ChrW(160), the non-breaking space
                ' U+00A0. "Nr. " plus one U+00A0, two spaces and two more U+00A0 gives six
                ' whitespace characters between "Nr." and "Nota". The next line puts seven between
                ' "Data" and "Reg.": one space, one U+00A0, two spaces and three U+00A0.
                I_Nota_ModificaModifica.DataGrid1.Columns(1).HeaderText = "Nr. " & ChrW(160) & "  " & ChrW(160) & ChrW(160) & "Nota"
                I_Nota_ModificaModifica.DataGrid1.Columns(2).HeaderText = "Data " & ChrW(160) & "  " & ChrW(160) & ChrW(160) & ChrW(160) & "Reg."
                I_Nota_ModificaModifica.DataGrid1.Columns(4).HeaderText = "Cliente"

        End Select

    End Sub

    ''' <summary>
    ''' Relabels DataGrid2 of I_partita_doppia_ConValuta: columns 1 to 8 by position, plus one
    ''' column found by its name "definito". Columns 5 and 6 take plain debit and credit labels, and
    ''' columns 7 and 8 the same pair marked with the euro sign.
    ''' </summary>
    Public Sub TraduciFormDataGrid_i_partita_doppia_ConValuta()

        '--------------------------------------------------------------------------------------------
        On Error Resume Next
        Dim f As String
        f = "i_partita_doppia_ConValuta"
        ' Exits before any header is written when IsLd answers False for this key.
        If IsLd(f) = False Then Exit Sub

        'NON prendiamo il testo x cur 1, 2, 3 da ld_, ma lo costruiamo qui
        'l'utility traduce scriverà semplicemente
        'tx_debit     tr_npwprjclicurrnote1
        Select Case Id_LinguaClient
            ' Column 2 is set before column 1 in every branch. Each line writes a different
            ' column, so the order has no effect on the result.
            Case "EN"
                I_partita_doppia_ConValuta.DataGrid2.Columns(2).HeaderText = "Account"
                I_partita_doppia_ConValuta.DataGrid2.Columns(1).HeaderText = "Budget Ltem"
                I_partita_doppia_ConValuta.DataGrid2.Columns(3).HeaderText = "Description"
                I_partita_doppia_ConValuta.DataGrid2.Columns(4).HeaderText = "Ref_Nr"
                I_partita_doppia_ConValuta.DataGrid2.Columns(5).HeaderText = "Debit"
                I_partita_doppia_ConValuta.DataGrid2.Columns(6).HeaderText = "Credit"
                I_partita_doppia_ConValuta.DataGrid2.Columns(7).HeaderText = "€ DEBIT"
                I_partita_doppia_ConValuta.DataGrid2.Columns(8).HeaderText = "€ CREDIT"
                ' The "definito" column is addressed by name, so its label still lands on the
                ' right column if the columns are reordered. If no column carries that name, this
                ' line raises, and with errors resumed it is skipped and the header stays as it
                ' was.
                I_partita_doppia_ConValuta.DataGrid2.Columns("definito").HeaderText = "Fixed exchange"
            Case "ES"
                I_partita_doppia_ConValuta.DataGrid2.Columns(2).HeaderText = "Cuenta"
                I_partita_doppia_ConValuta.DataGrid2.Columns(1).HeaderText = "Rubro"
                I_partita_doppia_ConValuta.DataGrid2.Columns(3).HeaderText = "Descripción"
                I_partita_doppia_ConValuta.DataGrid2.Columns(4).HeaderText = "Ref_Nr"
                I_partita_doppia_ConValuta.DataGrid2.Columns(5).HeaderText = "Débito"
                I_partita_doppia_ConValuta.DataGrid2.Columns(6).HeaderText = "Haber"
                I_partita_doppia_ConValuta.DataGrid2.Columns(7).HeaderText = "€ DEBE"
                I_partita_doppia_ConValuta.DataGrid2.Columns(8).HeaderText = "€ HABER"
                I_partita_doppia_ConValuta.DataGrid2.Columns("definito").HeaderText = "Cambio fijo"
            Case "PO"
                I_partita_doppia_ConValuta.DataGrid2.Columns(2).HeaderText = "Conta"
                I_partita_doppia_ConValuta.DataGrid2.Columns(1).HeaderText = "Rubrica orçamental"
                I_partita_doppia_ConValuta.DataGrid2.Columns(3).HeaderText = "Descrição"
                I_partita_doppia_ConValuta.DataGrid2.Columns(4).HeaderText = "Ref_Nr"
                I_partita_doppia_ConValuta.DataGrid2.Columns(5).HeaderText = "Dar"
                I_partita_doppia_ConValuta.DataGrid2.Columns(6).HeaderText = "Have"
                I_partita_doppia_ConValuta.DataGrid2.Columns(7).HeaderText = "€ DARE"
                I_partita_doppia_ConValuta.DataGrid2.Columns(8).HeaderText = "HAVE €"
                I_partita_doppia_ConValuta.DataGrid2.Columns("definito").HeaderText = "Câmbios fixo"
            Case "FR"
                I_partita_doppia_ConValuta.DataGrid2.Columns(2).HeaderText = "Compte"
                I_partita_doppia_ConValuta.DataGrid2.Columns(1).HeaderText = "Poste budgétaire"
                I_partita_doppia_ConValuta.DataGrid2.Columns(3).HeaderText = "Description"
                I_partita_doppia_ConValuta.DataGrid2.Columns(4).HeaderText = "Ref_Nr"
                I_partita_doppia_ConValuta.DataGrid2.Columns(5).HeaderText = "Donner"
                I_partita_doppia_ConValuta.DataGrid2.Columns(6).HeaderText = "Avoir"
                I_partita_doppia_ConValuta.DataGrid2.Columns(7).HeaderText = "€ DARE"
                I_partita_doppia_ConValuta.DataGrid2.Columns(8).HeaderText = "HAVE €"
                I_partita_doppia_ConValuta.DataGrid2.Columns("definito").HeaderText = "Changer fixe"
            ' Default branch for any code other than EN, ES, PO or FR. Column 4 keeps "Ref_Nr" in
            ' every language.
            Case Else
                I_partita_doppia_ConValuta.DataGrid2.Columns(2).HeaderText = "Conto"
                I_partita_doppia_ConValuta.DataGrid2.Columns(1).HeaderText = "Budget Line"
                I_partita_doppia_ConValuta.DataGrid2.Columns(3).HeaderText = "Descrizione"
                I_partita_doppia_ConValuta.DataGrid2.Columns(4).HeaderText = "Ref_Nr"
                I_partita_doppia_ConValuta.DataGrid2.Columns(5).HeaderText = "Dare"
                I_partita_doppia_ConValuta.DataGrid2.Columns(6).HeaderText = "Avere"
                I_partita_doppia_ConValuta.DataGrid2.Columns(7).HeaderText = "€ DARE"
                I_partita_doppia_ConValuta.DataGrid2.Columns(8).HeaderText = "€ AVERE"
                I_partita_doppia_ConValuta.DataGrid2.Columns("definito").HeaderText = "Cambio Fisso"
        End Select
    End Sub

    ''' <summary>
    ''' Relabels eight columns of DataGrid2 on ImportaDaFileXlsPd: 6, 8, 13, and 15 through 19.
    ''' Columns 7, 9 to 12 and 14 keep their existing headers. The key string ends in uppercase
    ''' "PD", while the form reference is spelled ImportaDaFileXlsPd. VB resolves the reference
    ''' regardless of case, but IsLd receives the key exactly as written.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ImportaDaFileXlsPD()

        'Non è mai elegant fare queste cose cosi', ma diciamo che e' il modo piu' 'semplice e veloce'

        '--------------------------------------------------------------------------------------------
        On Error Resume Next
        Dim f As String
        f = "ImportaDaFileXlsPD"
        ' Nothing below runs unless IsLd answers True for this key.
        If IsLd(f) = False Then Exit Sub

        'NON prendiamo il testo x cur 1, 2, 3 da ld_, ma lo costruiamo qui
        'l'utility traduce scriverà semplicemente
        'tx_debit     tr_npwprjclicurrnote1
        Select Case Id_LinguaClient
            ' Columns 16 and 17 get the debit and credit labels for amounts in currency, and 18
            ' and 19 the plain debit and credit. Under EN, for example, column 17 reads "Credit
            ' currency" and column 19 reads "Credit".
            Case "EN"
                ' Columns 6, 8, 13 and 15 carry NPW-marked labels. Under EN, columns 15 and 8
                ' receive the identical text "B.Line NPW", so only their positions tell them
                ' apart.
                ImportaDaFileXlsPd.DataGrid2.Columns(13).HeaderText = "Currency NPW"
                ImportaDaFileXlsPd.DataGrid2.Columns(15).HeaderText = "B.Line NPW"
                ImportaDaFileXlsPd.DataGrid2.Columns(16).HeaderText = "Debit Curr"
                ImportaDaFileXlsPd.DataGrid2.Columns(17).HeaderText = "Credit currency"
                ImportaDaFileXlsPd.DataGrid2.Columns(18).HeaderText = "Debit"
                ImportaDaFileXlsPd.DataGrid2.Columns(19).HeaderText = "Credit"
                ImportaDaFileXlsPd.DataGrid2.Columns(6).HeaderText = "NPW project"
                ImportaDaFileXlsPd.DataGrid2.Columns(8).HeaderText = "B.Line NPW"
            Case "ES"
                ImportaDaFileXlsPd.DataGrid2.Columns(13).HeaderText = "Moneda NPW"
                ImportaDaFileXlsPd.DataGrid2.Columns(15).HeaderText = "Cuenta C / P NPW"
                ImportaDaFileXlsPd.DataGrid2.Columns(16).HeaderText = "Dar Rate"
                ImportaDaFileXlsPd.DataGrid2.Columns(17).HeaderText = "Moneda Crédito"
                ImportaDaFileXlsPd.DataGrid2.Columns(18).HeaderText = "Debe"
                ImportaDaFileXlsPd.DataGrid2.Columns(19).HeaderText = "Haber"
                ImportaDaFileXlsPd.DataGrid2.Columns(6).HeaderText = "Proyecto NPW"
                ImportaDaFileXlsPd.DataGrid2.Columns(8).HeaderText = "Cuenta NPW"
            Case "PO"
                ImportaDaFileXlsPd.DataGrid2.Columns(13).HeaderText = "Moeda NPW"
                ImportaDaFileXlsPd.DataGrid2.Columns(15).HeaderText = "Conta C / P NPW"
                ImportaDaFileXlsPd.DataGrid2.Columns(16).HeaderText = "Dando Classificação"
                ImportaDaFileXlsPd.DataGrid2.Columns(17).HeaderText = "Moeda Crédito"
                ImportaDaFileXlsPd.DataGrid2.Columns(18).HeaderText = "Débito"
                ImportaDaFileXlsPd.DataGrid2.Columns(19).HeaderText = "Have"
                ImportaDaFileXlsPd.DataGrid2.Columns(6).HeaderText = "Projeto NPW"
                ImportaDaFileXlsPd.DataGrid2.Columns(8).HeaderText = "Conta NPW"
            Case "FR"
                ImportaDaFileXlsPd.DataGrid2.Columns(13).HeaderText = "Devise SNP"
                ImportaDaFileXlsPd.DataGrid2.Columns(15).HeaderText = "Compte C / P VAN"
                ImportaDaFileXlsPd.DataGrid2.Columns(16).HeaderText = "Taux Donner"
                ImportaDaFileXlsPd.DataGrid2.Columns(17).HeaderText = "Ayant devise"
                ImportaDaFileXlsPd.DataGrid2.Columns(18).HeaderText = "Débiter"
                ImportaDaFileXlsPd.DataGrid2.Columns(19).HeaderText = "Avoir"
                ImportaDaFileXlsPd.DataGrid2.Columns(6).HeaderText = "Projet SNP"
                ImportaDaFileXlsPd.DataGrid2.Columns(8).HeaderText = "Compte SNP"
            ' Default Italian labels for every code not matched above, including an empty one. For
            ' example, "Valuta Npw" in column 13 pairs with "Dare Valuta" and "Avere in Valuta" in
            ' columns 16 and 17.
            Case Else
                ImportaDaFileXlsPd.DataGrid2.Columns(13).HeaderText = "Valuta Npw"
                ImportaDaFileXlsPd.DataGrid2.Columns(15).HeaderText = "Conto C/P Npw"
                ImportaDaFileXlsPd.DataGrid2.Columns(16).HeaderText = "Dare Valuta"
                ImportaDaFileXlsPd.DataGrid2.Columns(17).HeaderText = "Avere in Valuta"
                ImportaDaFileXlsPd.DataGrid2.Columns(18).HeaderText = "Dare"
                ImportaDaFileXlsPd.DataGrid2.Columns(19).HeaderText = "Avere"
                ImportaDaFileXlsPd.DataGrid2.Columns(6).HeaderText = "Progetto Npw"
                ImportaDaFileXlsPd.DataGrid2.Columns(8).HeaderText = "Conto Npw"
        End Select
    End Sub
End Module
