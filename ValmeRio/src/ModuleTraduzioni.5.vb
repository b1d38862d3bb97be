' Returns interface messages about budgets, bookkeeping imports, accounts and currencies in the
' language picked by the shared Id_LinguaClient code. Each function reads that code and matches it
' against "EN", "ES", "PO" and "FR". Any other value falls back to the Italian text, which
' therefore acts as the default language. The functions keep no state of their own and need no
' call order, and Id_LinguaClient is read at each call, so a change to it shows up on the next
' call. Many texts begin or end with spaces so they can be joined with numbers or with one
' another.
Partial Module ModuleTraduzioni

    ''' <summary>
    ''' Gives the warning that a standard budget is missing. The returned text ends in a space, so
    ''' anything joined after it stays apart from the last word.
    ''' </summary>
    Public Function S_MissingStd() As String
        ' With On Error Resume Next, a runtime error inside the body is skipped rather than
        ' raised. If no branch ends up assigning the result, the String return value stays
        ' Nothing.
        On Error Resume Next
        ' Matching is on the whole code and, under the default binary comparison, is
        ' case-sensitive: "EN" matches, but "en" or "EN " fall to Case Else. A Nothing code
        ' compares equal to an empty string and also lands in Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                S_MissingStd = "Standard Budget is missing "
            Case "ES"
                S_MissingStd = "Standard todavía no existe! "
            ' The Portuguese branch is keyed "PO", not "PT", so a client whose code is "PT" gets
            ' the Italian fallback.
            Case "PO"
                S_MissingStd = "Standard ainda não existe! "
            Case "FR"
                S_MissingStd = "Standard ne existe pas ! "
            ' Case Else covers every code not listed, including Italian and unknown codes, so
            ' every language setting gets some text.
            Case Else
                S_MissingStd = "Lo standard non esiste ! "
        End Select
    End Function

    ''' <summary>
    ''' Builds a two-line legend for the shortcuts that mark a project closed (Ctrl+S) or open
    ''' (Ctrl+N). The vbCrLf splits it, so the English result is "&lt;Ctrl&gt; + S - Project is
    ''' Closed  " followed by "&lt;Ctrl&gt; + N - Project is Open " on the next line.
    ''' </summary>
    Public Function S_ProjOpClo() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                ' The & at the end of the line continues the expression, so the second literal
                ' belongs to the same assignment.
                S_ProjOpClo = "<Ctrl> + S - Project is Closed  " & vbCrLf &
            "<Ctrl> + N - Project is Open "
            Case "ES"
                S_ProjOpClo = "<Ctrl> + S - Proyecto cerrado  " & vbCrLf &
            "<Ctrl> + N - Proyecto Aberto "
            Case "PO"
                S_ProjOpClo = "<Ctrl> + S - Projeto fechado " & vbCrLf &
            "<Ctrl> + N - Projeto Aberto   "
            Case "FR"
                S_ProjOpClo = "<Ctrl> + S - Projet Fermé " & vbCrLf &
            "<Ctrl> + N - Projet Ouvert "
            Case Else
                S_ProjOpClo = "<Ctrl> + S - Progetto chiuso " & vbCrLf &
            "<Ctrl> + N - Progetto aperto "
        End Select
    End Function


    ''' <summary>
    ''' Returns the notice that edits have not been saved; it is a statement, not a question.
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
    ''' Returns a question asking whether to go on renaming the budget. The function only returns
    ''' the text; it neither asks the user nor renames anything itself.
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
    ''' Returns the question whether to reload data from the bookkeeping. Like the other question
    ''' texts, it ends with a question mark and a space.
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
    ''' Returns a field label with a colon. The Portuguese and Italian branches give the same text,
    ''' "Nome :  ", with two trailing spaces, while the other branches have one.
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
    ''' Returns the instruction to replace the "(Local)" currency with the ISO currency in force in
    ''' the country. The parenthesised word is literal message text, not a substituted value.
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
                S_InfoIsoValuta = "Occorre sostituire la Valuta (Local) con l'ISO Valuta vigente nello Stato  "
        End Select
    End Function

    ''' <summary>
    ''' Returns the first half of a record-range phrase. Joined with S_InfoAnd and two numbers, as
    ''' in S_InfoRegTra() &amp; 12 &amp; S_InfoAnd() &amp; 40, the English result is "Record Nr.
    ''' between  12  And   40".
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
    ''' Returns a conjunction padded with spaces on both sides, so it can sit between two values
    ''' with no extra spacing. The Portuguese and Italian branches share "  e   ".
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
    ''' Returns the warning to check records for changes of currency.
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
                S_WarningChange = "Controlla i cambi Valuta!!! "
        End Select
    End Function

    ''' <summary>
    ''' Returns the message that the USD rate is wrong and the import cannot proceed. The function
    ''' does not stop any import itself; it only supplies the wording.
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
    ''' Returns a label for a count of affected rows. Because of its trailing spaces, appending 25
    ''' gives "Rows affected   25" in English.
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
    ''' Returns the warning that categories are missing. The Italian default words it as levels not
    ''' having been loaded.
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
    ''' Returns the warning that a table with the requested name is already present.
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
    ''' Returns the warning that the entered description is already present.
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
    ''' Returns the message about accounts absent from the basic tables. The Italian default is
    ''' phrased as an instruction to insert them, while the other branches state that they are
    ''' missing.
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
    ''' Returns the reminder to load a transitory account among the income-statement accounts and
    ''' then add it in Sitgen. S_WarnTransitorioPatr is its balance-sheet counterpart.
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

    ''' <summary>
    ''' Gives the same reminder as S_WarnTransitorioEco but for the balance-sheet accounts. The
    ''' English texts of the two differ only by the word "budgetary".
    ''' </summary>
    Public Function S_WarnTransitorioPatr() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnTransitorioPatr = "Insert temporary  account  and memo the value in Sitgen Tables "
            Case "ES"
                S_WarnTransitorioPatr = "Cargar la cuenta transitoria en el balance general, a continuación, colóquelo en Sitgen "
            Case "PO"
                S_WarnTransitorioPatr = "Coloque a conta suspense no balanço, em seguida, colocá-lo em Sitgen "
            Case "FR"
                S_WarnTransitorioPatr = "Chargez le compte d'attente dans le bilan, puis placez-le dans Sitgen "
            Case Else
                S_WarnTransitorioPatr = "Caricare il conto transitorio nei conti patrimoniali, poi inserirlo nella Sitgen "
        End Select
    End Function

    ''' <summary>
    ''' Returns a hint that double-clicking leads to entering a closure.
    ''' </summary>
    Public Function S_DblClickClosure() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_DblClickClosure = "DoubleClick to enter Closure   "
            Case "ES"
                S_DblClickClosure = "DoubleClick para entrar Clausura "
            Case "PO"
                S_DblClickClosure = "DoubleClick para entrar Encerramento "
            Case "FR"
                S_DblClickClosure = "DoubleClick pour entrer fermeture "
            Case Else
                S_DblClickClosure = "DoubleClick per registrare la chiusura   "
        End Select
    End Function

    ''' <summary>
    ''' Returns the hint that Ctrl+L shows the records. This shortcut is separate from the Ctrl+S
    ''' and Ctrl+N pair in S_ProjOpClo.
    ''' </summary>
    Public Function S_InfoCtrlLWatchRec() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoCtrlLWatchRec = "<Ctrl> + L to watch at records  "
            Case "ES"
                S_InfoCtrlLWatchRec = "<Ctrl> + L para ver en los registros "
            Case "PO"
                S_InfoCtrlLWatchRec = "<Ctrl> + L para assistir em registros "
            Case "FR"
                S_InfoCtrlLWatchRec = "<Ctrl> + L pour regarder à records "
            Case Else
                S_InfoCtrlLWatchRec = "<Ctrl> + L per Visualizzare i movimenti  "
        End Select
    End Function

    ''' <summary>
    ''' Returns the question whether a change should be applied to all data under the same account.
    ''' </summary>
    Public Function S_Q_AggCeeTutti() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_Q_AggCeeTutti = "Should I modify all data within the same account? "
            Case "ES"
                S_Q_AggCeeTutti = "Debo modificar todos los datos dentro de la misma cuenta? "
            Case "PO"
                S_Q_AggCeeTutti = "Devo modificar todos os dados na mesma conta? "
            Case "FR"
                S_Q_AggCeeTutti = "Dois-je modifier toutes les données dans le même compte? "
            Case Else
                S_Q_AggCeeTutti = "Aggiorno tutti i conti uguali? "
        End Select
    End Function

    ''' <summary>
    ''' Returns the start of a length-limit message for a ledger code. The trailing spaces leave
    ''' room for the limit, and S_ShCaratteri supplies the unit. For example, S_InfoLenLedger()
    ''' &amp; 4 &amp; S_ShCaratteri() gives "Ledger may not exceed   4   digits    " in English.
    ''' </summary>
    Public Function S_InfoLenLedger() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoLenLedger = "Ledger may not exceed   "
            Case "ES"
                S_InfoLenLedger = "Ledger no podrá exceder "
            Case "PO"
                S_InfoLenLedger = "Ledger não pode exceder "
            Case "FR"
                S_InfoLenLedger = "Ledger ne peut pas dépasser "
            Case Else
                S_InfoLenLedger = "Il mastro deve essere lungo max  "
        End Select
    End Function

    ''' <summary>
    ''' Follows the same pattern as S_InfoLenLedger, but for account codes. The Italian default
    ''' reads "must be long" without "max", so a number joined after it reads as a length rather
    ''' than an upper limit.
    ''' </summary>
    Public Function S_InfoLenAccount() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoLenAccount = "Account may not exceed   "
            Case "ES"
                S_InfoLenAccount = "Cuenta no podrá exceder "
            Case "PO"
                S_InfoLenAccount = "Conta não pode exceder "
            Case "FR"
                S_InfoLenAccount = "Compte ne peut excéder "
            Case Else
                S_InfoLenAccount = "Il conto deve essere lungo  "
        End Select
    End Function

    ''' <summary>
    ''' Follows the same pattern as S_InfoLenLedger and S_InfoLenAccount, but for sub-account codes,
    ''' and can likewise be followed by a number and S_ShCaratteri.
    ''' </summary>
    Public Function S_InfoLenSubAccount() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoLenSubAccount = "Sub-Account may not exceed   "
            Case "ES"
                S_InfoLenSubAccount = "Sub-Cuenta no podrá exceder "
            Case "PO"
                S_InfoLenSubAccount = "Sub-Conta não pode exceder "
            Case "FR"
                S_InfoLenSubAccount = "Sur-Compte ne peut excéder "
            Case Else
                S_InfoLenSubAccount = "Il sottoconto deve essere lungo  "
        End Select
    End Function

    ''' <summary>
    ''' Returns the unit word for the length messages, padded on the left so it follows a number
    ''' cleanly. The Spanish, Portuguese and French words are singular with a single trailing space,
    ''' while English and Italian carry several trailing spaces.
    ''' </summary>
    Public Function S_ShCaratteri() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_ShCaratteri = "   digits    "
            Case "ES"
                S_ShCaratteri = "   dígito "
            Case "PO"
                S_ShCaratteri = "   dígito "
            Case "FR"
                S_ShCaratteri = "   chiffre "
            Case Else
                S_ShCaratteri = "   caratteri    "
        End Select
    End Function

    ''' <summary>
    ''' Returns a two-line message: the first line says the record is already checked in the
    ''' bookkeeping, and the second says it cannot be deleted. The vbCrLf makes it show as two lines
    ''' in a message box or a multi-line control.
    ''' </summary>
    Public Function S_WarnRcdSpuntatoNoDel() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnRcdSpuntatoNoDel = "Record is checked in bookkepping  " & vbCrLf & "Deletion is forbidden !!! "
            Case "ES"
                S_WarnRcdSpuntatoNoDel = "Registro se comprueba en bookkepping  " & vbCrLf & " Supresión está prohibido !!!"
            Case "PO"
                S_WarnRcdSpuntatoNoDel = "Registro é Verificada em bookkepping  " & vbCrLf & " Exclusão é proibido !!! "
            Case "FR"
                S_WarnRcdSpuntatoNoDel = "Enregistrez est cochée dans bookkepping  " & vbCrLf & " La suppression est interdit !!! "
            Case Else
                S_WarnRcdSpuntatoNoDel = "Registrazione già controllata in contabilità " & vbCrLf & "Non è possibile cancellarla!! "
        End Select
    End Function

    Public Function S_InfoCreoIlFile() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoCreoIlFile = "I am going to create file    "
            Case "ES"
                S_InfoCreoIlFile = "Voy a crear el archivo  "
            Case "PO"
                S_InfoCreoIlFile = "Eu estou indo para criar arquivo  "
            Case "FR"
                S_InfoCreoIlFile = "Je vais créer un fichier  "
            Case Else
                S_InfoCreoIlFile = "Verrà creato il file   "
        End Select
    End Function

    ''' <summary>
    ''' Returns the warning that the entered data duplicates existing data.
    ''' </summary>
    Public Function S_DoubledData() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_DoubledData = "Doubled info !!!  "
            Case "ES"
                S_DoubledData = "Info duplicado !!!  "
            Case "PO"
                S_DoubledData = "Informação dobrou !!!  "
            Case "FR"
                S_DoubledData = "Renseignements doublé !!!  "
            Case Else
                S_DoubledData = "Il dato esiste già !!!  "
        End Select
    End Function

    ''' <summary>
    ''' Returns a label for a record number; appending 7 gives "Record Number   7" in English.
    ''' </summary>
    Public Function S_InfoRcdNr() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoRcdNr = "Record Number   "
            Case "ES"
                S_InfoRcdNr = "Número De Registro   "
            Case "PO"
                S_InfoRcdNr = "Número do Registro   "
            Case "FR"
                S_InfoRcdNr = "Numéro du dossier   "
            Case Else
                S_InfoRcdNr = "Registrazione Numero   "
        End Select
    End Function

    ''' <summary>
    ''' Returns the warning that the account for expenses paid to a partner is missing. The Italian
    ''' default adds that such expenses cannot be recorded, which the other branches do not say.
    ''' </summary>
    Public Function S_WarnMancaOneriPartner() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnMancaOneriPartner = "Account for expenditures paid to  partner is missing !!!!  "
            Case "ES"
                S_WarnMancaOneriPartner = "Dar cuenta de los gastos pagados a los socios que falta !!!! "
            Case "PO"
                S_WarnMancaOneriPartner = "Representar as despesas pagas a parceira está faltando !!!! "
            Case "FR"
                S_WarnMancaOneriPartner = "Rendre compte des dépenses payées aux partenaires qui manque !!!! "
            Case Else
                S_WarnMancaOneriPartner = "Non è stato caricanto il conto degli oneri per il Partner! Non è possibile registrarli..... "
        End Select
    End Function

    ''' <summary>
    ''' Every branch returns the same English text, so the result is the same whatever
    ''' Id_LinguaClient holds, even though the function still reads it.
    ''' </summary>
    Public Function S_WIP() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WIP = "Work in progress "
            Case "ES"
                S_WIP = "Work in progress "
            Case "PO"
                S_WIP = "Work in progress "
            Case "FR"
                S_WIP = "Work in progress "
            Case Else
                S_WIP = "Work in progress "
        End Select
    End Function

End Module
