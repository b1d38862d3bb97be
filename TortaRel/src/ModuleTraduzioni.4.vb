' Returns user-interface messages in the client's language. Each public function reads
' Id_LinguaClient, compares it with the codes EN, ES, PO and FR, and returns the matching literal.
' Any other value gets the Italian text. The functions share no state except that variable, so
' they can be called in any order. Nothing is cached: changing Id_LinguaClient changes what every
' later call returns. Many texts start or end with spaces so callers can join values onto them,
' and some contain vbCrLf so they display on several lines.
Partial Module ModuleTraduzioni

    ''' <summary>
    ''' Every function in this module returns its text by assigning to its own name, which Visual
    ''' Basic treats as the return value. Exactly one branch of the Select Case runs, and that
    ''' branch decides what the caller gets.
    ''' </summary>
    Public Function S_NgoBdgtMiss() As String
        ' With On Error Resume Next, a runtime error inside the function does not reach the
        ' caller. Execution moves on to the next statement, so a caller does not need its own
        ' error handling around these lookups.
        On Error Resume Next
        ' The whole code string is compared with each Case. A value such as "EN " with a trailing
        ' space equals none of the four codes, so it takes the Italian branch.
        Select Case Id_LinguaClient
            Case "EN"
                S_NgoBdgtMiss = "NGO's Budget is missing "
            Case "ES"
                S_NgoBdgtMiss = "El asiento  no cargar Presupuesto de la ONG  "
            Case "PO"
                S_NgoBdgtMiss = "A sede não carregou Orçamento a ONG  "
            Case "FR"
                S_NgoBdgtMiss = "Le siègene pas téléchargé les Budget de ONG   "
            ' Case Else catches every code not listed above, which makes Italian the default
            ' language for this function and for every other function in the module.
            Case Else
                S_NgoBdgtMiss = "La sede non ha caricato il Budget dell'ONG "
        End Select
    End Function
    ''' <summary>
    ''' Returns a prompt asking the user to select a row. Like most texts here it ends with a space,
    ''' so a caller can append more text without adding a separator.
    ''' </summary>
    Public Function S_Select_Row() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_Select_Row = "Select a Row!!! "
            Case "ES"
                S_Select_Row = "Seleccionar una línea !!! "
            Case "PO"
                S_Select_Row = "Selecione uma linha !!! "
            Case "FR"
                S_Select_Row = "Sélectionnez une ligne !!! "
            Case Else
                S_Select_Row = "Seleziona una riga!!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns a prompt asking the user to choose a currency. It follows the same four-code match
    ''' with an Italian fallback as the rest of the module.
    ''' </summary>
    Public Function S_SelCurr() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_SelCurr = "Choose currency "
            Case "ES"
                S_SelCurr = "Selecciona moneda "
            Case "PO"
                S_SelCurr = "Seleciona uma moeda "
            Case "FR"
                S_SelCurr = "Choisir la devise "
            Case Else
                S_SelCurr = "Seleziona la valuta "
        End Select
    End Function
    ''' <summary>
    ''' Returns a prompt asking the user to choose a donor. The trailing space lets a caller join a
    ''' name or value directly after the text.
    ''' </summary>
    Public Function S_SelDonor() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_SelDonor = "Please choose donor "
            Case "ES"
                S_SelDonor = "Seleccione el Dador "
            Case "PO"
                S_SelDonor = "Selecione o Doador "
            Case "FR"
                S_SelDonor = "Sélectionnez le Donateur "
            Case Else
                S_SelDonor = "Seleziona il Donatore "
        End Select
    End Function
    ''' <summary>
    ''' Returns a prompt asking the user to choose a project. It has the same structure as the donor
    ''' and currency prompts above.
    ''' </summary>
    Public Function S_SelProj() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_SelProj = "Please choose Project "
            Case "ES"
                S_SelProj = "Seleccione el proyecto "
            Case "PO"
                S_SelProj = "Selecione o projeto "
            Case "FR"
                S_SelProj = "Sélectionnez le projet "
            Case Else
                S_SelProj = "Seleziona il progetto "
        End Select
    End Function
    ''' <summary>
    ''' Returns a message saying an entered amount is wrong. The English and Italian texts end with
    ''' exclamation marks and the other three do not.
    ''' </summary>
    Public Function S_WrongAmount() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WrongAmount = "Amount is wrong!!! "
            Case "ES"
                S_WrongAmount = "Monto incorrecta "
            Case "PO"
                S_WrongAmount = "Valor errado "
            Case "FR"
                S_WrongAmount = "Montant inexact "
            Case Else
                S_WrongAmount = "Importo errato!!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns a prompt asking the user to choose a branch. It is phrased as an instruction and
    ''' ends with a space, like the other selection prompts in this module.
    ''' </summary>
    Public Function S_SelBranch() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_SelBranch = "Please choose a Branch "
            Case "ES"
                S_SelBranch = "Seleccionar un oficina !!! "
            Case "PO"
                S_SelBranch = "Selecione um local !!! "
            Case "FR"
                S_SelBranch = "Choisissez un emplacement !!! "
            Case Else
                S_SelBranch = "Seleziona una sede!!! "
        End Select
    End Function

    ''' <summary>
    ''' Returns a multi-line confirmation text about reloading expenditure-recovery records for one
    ''' branch from a spreadsheet. It is built by joining literal pieces and vbCrLf with the &amp;
    ''' operator.
    ''' </summary>
    Public Function S_SicFinPlanExpRec() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                ' The English branch has two vbCrLf separators, so it shows as three lines, the
                ' last of which asks whether to proceed.
                S_SicFinPlanExpRec = "Expenditures recovery for the Branch in the file will replace old records, they will be erased! " & vbCrLf & "Branch is selected from excel file it could contaimn only one, to avoid confusion " & vbCrLf & " Should proceed? "
            Case "ES"
                ' The Spanish, Portuguese and French branches each join five segments with four
                ' vbCrLf separators, so they show as five lines.
                S_SicFinPlanExpRec = "Ellos se cobrarán todas las previsiones de recuperación de costos Ong " & vbCrLf & "asiento en el archivo que está importando " & vbCrLf & "El procesamiento se realiza por el sitio " & vbCrLf & "y el archivo de Excel puede contener sólo un sede  " & vbCrLf & " Estás seguro?  "
            Case "PO"
                S_SicFinPlanExpRec = "Eles serão cobradas todas as previsões de recuperação custa Ong " & vbCrLf & "assento no arquivo que você está importando " & vbCrLf & "O processamento é feito pelo site de " & vbCrLf & "eo arquivo excel pode conter apenas um sede  " & vbCrLf & " Você tem certeza?  "
            Case "FR"
                S_SicFinPlanExpRec = "Ils seront facturés toutes les prévisions de reprise coûte Ong " & vbCrLf & "siège dans le fichier que vous importez " & vbCrLf & "Le traitement est effectué par site " & vbCrLf & "et le fichier Excel peut contenir qu'un seul siège " & vbCrLf & "vous êtes sûr?  "
            Case Else
                ' The & at the end of each source line carries the expression onto the next line.
                ' The result is still one string with four vbCrLf breaks, shown as five lines
                ' ending in the question.
                S_SicFinPlanExpRec = "Saranno ricaricate tutte le previsioni di Recupero Oneri Ong  " & vbCrLf &
                                                "della sede contenuta nel file che stai per importare  " & vbCrLf &
                                                "L'elaborazione è fatta per sede  " & vbCrLf &
                                                "ed il file di excel può contenere una sola sede " & vbCrLf &
                                                "SEI  SICURO ? "
        End Select
    End Function


    ''' <summary>
    ''' Returns a short completion message. Every branch ends with a space, so a caller can append
    ''' details after it.
    ''' </summary>
    Public Function S_Done() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_Done = "Done!!!!! "
            Case "ES"
                S_Done = "Hecho "
            Case "PO"
                S_Done = "Feito "
            Case "FR"
                S_Done = "Terminé "
            Case Else
                S_Done = "Fatto "
        End Select
    End Function
    ''' <summary>
    ''' Returns a message saying the accounts used for transfers have not been entered.
    ''' </summary>
    Public Function S_MissAccTransf() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_MissAccTransf = "Accounts for Transfers are not entered "
            Case "ES"
                S_MissAccTransf = "Cuentas para las transferencias no se introducen "
            Case "PO"
                S_MissAccTransf = "Contas para as transferências não são registados "
            Case "FR"
                S_MissAccTransf = "Comptes pour les transferts ne sont pas entrés "
            Case Else
                S_MissAccTransf = "Conti dei trasferimenti fondi con caricati "

        End Select
    End Function
    ''' <summary>
    ''' Returns a message saying a VAT record cannot be deleted or amended. Unlike most texts here,
    ''' none of these literals ends with a space.
    ''' </summary>
    Public Function S_NotDelVat() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_NotDelVat = "VAT record, delete/amend is not allowed!!!!"
            Case "ES"
                S_NotDelVat = "Registro del IVA, no se puede borrar / modificar!"
            Case "PO"
                S_NotDelVat = "O registro de IVA, você não pode excluir / alterar!"
            Case "FR"
                S_NotDelVat = "Enregistrement de la TVA, vous ne pouvez pas supprimer / modifier!"
            Case Else
                S_NotDelVat = "Registrazione IVA, non è possibile cancellare/modificare!"
        End Select
    End Function
    ''' <summary>
    ''' Returns a text phrased as a yes/no question about deleting, so it can serve as the body of a
    ''' confirmation prompt.
    ''' </summary>
    Public Function S_Delete() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_Delete = "Delete it? "
            Case "ES"
                S_Delete = "Quieres cancelar? "
            Case "PO"
                S_Delete = "Você quer cancelar? "
            Case "FR"
                S_Delete = "Voulez-vous annuler? "
            Case Else
                S_Delete = "Vuoi cancellare? "
        End Select
    End Function

    ''' <summary>
    ''' Returns a message rejecting duplicate keys. All five texts are emphatic statements, not
    ''' questions.
    ''' </summary>
    Public Function S_DoubledNA() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_DoubledNA = "Doubled Keys are not allowed!!!!!! "
            Case "ES"
                S_DoubledNA = "Clave duplicada !!!!!!!!!!! "
            Case "PO"
                S_DoubledNA = "Chave duplicada !!!!!!!!!!! "
            Case "FR"
                S_DoubledNA = "Clé en double !!!!!!!!!!! "
            Case Else
                S_DoubledNA = "Chiavi Duplicate non ammesse!!!!!!!!!!! "

        End Select
    End Function

    ''' <summary>
    ''' Returns a prompt asking the user to enter a date.
    ''' </summary>
    Public Function S_EnterDate() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_EnterDate = "Enter Date "
            Case "ES"
                S_EnterDate = "Introduzca la fecha "
            Case "PO"
                S_EnterDate = "Digite a data "
            Case "FR"
                S_EnterDate = "Entrez la date "
            Case Else
                S_EnterDate = "Inserire la data "
        End Select
    End Function

    ''' <summary>
    ''' Returns a message saying the standard budget does not exist yet.
    ''' </summary>
    Public Function S_MissingStd() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_MissingStd = "Standard Budget is missing "
            Case "ES"
                S_MissingStd = "Standard todavía no existe! "
            Case "PO"
                S_MissingStd = "Standard ainda não existe! "
            Case "FR"
                S_MissingStd = "Standard ne existe pas ! "
            Case Else
                S_MissingStd = "Lo standard non esiste ! "
        End Select
    End Function
    ''' <summary>
    ''' Returns a two-line text explaining two keyboard shortcuts. The single vbCrLf puts each
    ''' shortcut on its own line. Every language keeps the same "&lt;Ctrl&gt; + S" and "&lt;Ctrl&gt;
    ''' + N" prefixes, so only the words after them differ.
    ''' </summary>
    Public Function S_ProjOpClo() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_ProjOpClo = "<Ctrl> + S - Project is Closed  " & vbCrLf & "<Ctrl> + N - Project is Open "
            Case "ES"
                S_ProjOpClo = "<Ctrl> + S - Proyecto cerrado  " & vbCrLf & "<Ctrl> + N - Proyecto Aberto "
            Case "PO"
                S_ProjOpClo = "<Ctrl> + S - Projeto fechado " & vbCrLf & "<Ctrl> + N - Projeto Aberto   "
            Case "FR"
                S_ProjOpClo = "<Ctrl> + S - Projet Fermé " & vbCrLf & "<Ctrl> + N - Projet Ouvert "
            Case Else
                S_ProjOpClo = "<Ctrl> + S - Progetto chiuso " & vbCrLf & "<Ctrl> + N - Progetto aperto "

        End Select
    End Function
    ''' <summary>
    ''' Returns a message saying changes have not been saved.
    ''' </summary>
    Public Function S_InfoNonSalvo() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoNonSalvo = "Changes are not saved!!! "
            Case "ES"
                S_InfoNonSalvo = "Los cambios no guardados !!! "
            Case "PO"
                S_InfoNonSalvo = "Alterações não salvas !!! "
            Case "FR"
                S_InfoNonSalvo = "Modifications non enregistrées !!! "
            Case Else
                S_InfoNonSalvo = "Modifiche non salvate!!! "
        End Select
    End Function

    ''' <summary>
    ''' Returns a question asking whether to go on with renaming the budget table. It ends with a
    ''' question mark and a space.
    ''' </summary>
    Public Function S_QChangeBdgtName() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_QChangeBdgtName = "You are near to change the name of the Budget, are you sure I should proceed? "
            Case "ES"
                S_QChangeBdgtName = "Ha cambiado el nombre de la tabla del Presupuesto. La puedo cambiar el nombre? "
            Case "PO"
                S_QChangeBdgtName = "Você mudou o nome da tabela do Orçamento. O que eu mudar o nome? "
            Case "FR"
                S_QChangeBdgtName = "Vous avez changé le nom de la table le budget. Le renommer? "
            Case Else
                S_QChangeBdgtName = "Hai cambiato il nome della tabella del Budget. La devo rinominare ? "
        End Select
    End Function
    ''' <summary>
    ''' Returns a question asking whether to reload data from the bookkeeping records. It is worded
    ''' as a yes/no choice like the other confirmation texts.
    ''' </summary>
    Public Function S_Q_ImportBK() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_Q_ImportBK = "Wish you recover from your book-keeping? "
            Case "ES"
                S_Q_ImportBK = "Quieres volver a cargar los datos de la contabilidad? "
            Case "PO"
                S_Q_ImportBK = "Você quer recarregar os dados de contabilidade? "
            Case "FR"
                S_Q_ImportBK = "Voulez-vous recharger les données de la comptabilité? "
            Case Else
                S_Q_ImportBK = "Vuoi ricaricare i dati dalla contabilità? "
        End Select
    End Function
    ''' <summary>
    ''' Returns a label that ends in a colon and spaces, so a name can follow directly: with EN,
    ''' S_I_Nome() &amp; "Rossi" gives "Name : Rossi". The PO and Italian branches return identical
    ''' text, two trailing spaces included.
    ''' </summary>
    Public Function S_I_Nome() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_I_Nome = "Name : "
            Case "ES"
                S_I_Nome = "Nombre : "
            Case "PO"
                S_I_Nome = "Nome :  "
            Case "FR"
                S_I_Nome = "Nom : "
            Case Else
                S_I_Nome = "Nome :  "
        End Select
    End Function
    ''' <summary>
    ''' Returns an instruction to replace the placeholder currency "(Local)" with the ISO currency
    ''' code in force in the country.
    ''' </summary>
    Public Function S_InfoIsoValuta() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoIsoValuta = "Please replace (Local) with Iso Currency actually valid in the Country "
            Case "ES"
                S_InfoIsoValuta = "Debemos reemplazar la moneda (local) con la  ISO  moneda en vigor en el Estado "
            Case "PO"
                S_InfoIsoValuta = "Devemos substituir a moeda (local) com a  ISO de moeda em vigor no Estado "
            Case "FR"
                S_InfoIsoValuta = "Nous devons remplacer la monnaie (locale) avec la monnaie ISO en vigueur dans l'État "
            Case Else
                S_InfoIsoValuta = "Occorre sostituire la valuta (Local) con l'ISO Valuta vigente nello Stato  "
        End Select

    End Function

    ''' <summary>
    ''' Returns the opening of a range sentence that S_InfoAnd can close. With EN, S_InfoRegTra()
    ''' &amp; 10 &amp; S_InfoAnd() &amp; 20 gives "Record Nr. between  10  And   20". The spaces
    ''' inside the result come from the literals themselves.
    ''' </summary>
    Public Function S_InfoRegTra() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoRegTra = "Record Nr. between  "
            Case "ES"
                S_InfoRegTra = "Registro Nr. Entre   "
            Case "PO"
                S_InfoRegTra = "Gravar Nr. Entre   "
            Case "FR"
                S_InfoRegTra = "Enregistrez Nr. Entre   "
            Case Else
                S_InfoRegTra = "Registrazioni tra il Nr   "
        End Select
    End Function
    ''' <summary>
    ''' Returns a connective padded with spaces on both sides, so it can sit between two numbers
    ''' with no extra separators. The PO and Italian branches return the same word.
    ''' </summary>
    Public Function S_InfoAnd() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoAnd = "  And   "
            Case "ES"
                S_InfoAnd = "  y   "
            Case "PO"
                S_InfoAnd = "  e   "
            Case "FR"
                S_InfoAnd = "  et    "
            Case Else
                S_InfoAnd = "  e   "
        End Select
    End Function
    ''' <summary>
    ''' Returns a warning to check records involving a change of currency.
    ''' </summary>
    Public Function S_WarningChange() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarningChange = "Warning - Check your records for Change of Currency "
            Case "ES"
                S_WarningChange = "Revise sus registros de cambio de moneda !!! "
            Case "PO"
                S_WarningChange = "Verifique seus registros para a mudança de moeda !!! "
            Case "FR"
                S_WarningChange = "Vérifiez vos dossiers pour le changement de devise!!! "
            Case Else
                S_WarningChange = "Controlla i cambi valuta!!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns a message saying the USD exchange rate is wrong and the import cannot go ahead.
    ''' </summary>
    Public Function S_WarnUsdRate() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnUsdRate = "Rate for USD is It is wrong, you may not import!!!! "
            Case "ES"
                S_WarnUsdRate = "El precio de USD es Es un error, es posible que no importa !!! "
            Case "PO"
                S_WarnUsdRate = "Taxa para USD é É errado, você não pode importar !!! "
            Case "FR"
                S_WarnUsdRate = "Tarif USD est Il est faux, vous ne pouvez pas importer !!! "
            Case Else
                S_WarnUsdRate = "Il tasso di cambio per USD è errato, non possiamo importare!!!!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns a label followed by several spaces, so a count appended with &amp; reads as one
    ''' line: with EN, S_InfoRighe() &amp; 3 gives "Rows affected   3".
    ''' </summary>
    Public Function S_InfoRighe() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoRighe = "Rows affected   "
            Case "ES"
                S_InfoRighe = "Filas afectadas  "
            Case "PO"
                S_InfoRighe = "Linhas afetadas   "
            Case "FR"
                S_InfoRighe = "Lignes affectées   "
            Case Else
                S_InfoRighe = "Numero di righe interessate   "
        End Select
    End Function
    ''' <summary>
    ''' Returns a message saying categories are missing. The Italian text refers to levels that have
    ''' not been loaded.
    ''' </summary>
    Public Function S_WarnCatMissing() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnCatMissing = "Categories are missing !! "
            Case "ES"
                S_WarnCatMissing = "Categorías faltan !! "
            Case "PO"
                S_WarnCatMissing = "Categorias estão faltando !! "
            Case "FR"
                S_WarnCatMissing = "Catégories manquent !! "
            Case Else
                S_WarnCatMissing = "Non sono stati caricati i Livelli !!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns a message saying the table already exists.
    ''' </summary>
    Public Function S_WarnTabEsiste() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnTabEsiste = "Table already exists !!! "
            Case "ES"
                S_WarnTabEsiste = "Tabla ya existe !!! "
            Case "PO"
                S_WarnTabEsiste = "Tabela já existe !!! "
            Case "FR"
                S_WarnTabEsiste = "Tableau existe déjà !!! "
            Case Else
                S_WarnTabEsiste = "La Tabella esiste già !!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns a message saying the description already exists. The English, Spanish and Portuguese
    ''' literals spell "Descritpion" exactly as shown, so callers get that exact spelling.
    ''' </summary>
    Public Function S_WarnDescription() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnDescription = "Descritpion already exists !! "
            Case "ES"
                S_WarnDescription = "El descritpion ya existe !! "
            Case "PO"
                S_WarnDescription = "Descritpion já existe !! "
            Case "FR"
                S_WarnDescription = "Description existe déjà !! "
            Case Else
                S_WarnDescription = "Descrizione  già inserita !!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns a message saying accounts are missing from the basic tables. The Italian text is
    ''' phrased as an instruction to insert them.
    ''' </summary>
    Public Function S_MissContiTabBase() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_MissContiTabBase = "Accounts in the basic tables are missing !!! "
            Case "ES"
                S_MissContiTabBase = "Cuentas en los cuadros básicos faltan !!! "
            Case "PO"
                S_MissContiTabBase = "Contas nas tabelas básicas estão faltando !!! "
            Case "FR"
                S_MissContiTabBase = "Comptes dans les tableaux de base sont absents !!! "
            Case Else
                S_MissContiTabBase = "Inserrire i conti nelle tabelle di base !!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns an instruction about a temporary or suspense account and adding it in Sitgen. Every
    ''' language keeps the word Sitgen unchanged.
    ''' </summary>
    Public Function S_WarnTransitorioEco() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnTransitorioEco = "Insert temporary budgetary account  and memo the value in Sitgen Tables "
            Case "ES"
                S_WarnTransitorioEco = "Cargar la cuenta transitoria en la cuenta de resultados, a continuación, añadir en Sitgen "
            Case "PO"
                S_WarnTransitorioEco = "Coloque a conta suspense nas demonstrações do resultado, em seguida, adicione em Sitgen "
            Case "FR"
                S_WarnTransitorioEco = "Chargez le compte d'attente dans les déclarations de revenu, puis ajouter dans Sitgen "
            Case Else
                S_WarnTransitorioEco = "Caricare il conto transitorio nei conti economici, poi inserirlo nella Sitgen "
        End Select
    End Function
End Module
