' Supplies user-facing message text in the client's language, one prompt, warning or keyboard hint
' per function. Each function reads the shared Id_LinguaClient value at call time and returns a
' fixed string. The codes "EN", "ES", "PO" and "FR" pick English, Spanish, Portuguese and French,
' and any other value falls to Case Else, which returns Italian. No state is kept here, so the
' functions can be called in any order, and a change to Id_LinguaClient takes effect on the next
' call.
Partial Module ModuleTraduzioni

    ''' <summary>
    ''' Asks whether to replace data using a field. With Id_LinguaClient = "EN" the English question
    ''' is returned. A value such as "DE", or an empty string, matches no Case and gets the Italian
    ''' text from Case Else.
    ''' </summary>
    Public Function S_AskRimpiazzoField() As String
        ' On Error Resume Next makes a runtime error continue at the following statement instead
        ' of reaching the caller. If an error kept every Return from running, the function would
        ' end and return Nothing rather than throw.
        On Error Resume Next

        ' The code is matched as a whole string against the four literals, so "EN" and "ENG"
        ' differ. A Nothing value compares equal to the empty string in Visual Basic and therefore
        ' also lands in Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                Return "Replace Data  by sing Fieled? "
            Case "ES"
                Return "Quiere reemplazar información con La oficina local? "
            Case "PO"
                Return "Você deseja substituir informações?"
            Case "FR"
                Return "Voulez-vous remplacer les informations? "
            Case Else
                Return "Sostituisco i dati usando il Field? "
        End Select
    End Function

    ''' <summary>
    ''' Confirms replacing exchange rates. The PO branch returns exactly the same generic "replace
    ''' information" question as the PO branches of S_AskRimpiazzoField and S_SicSostituire. Case
    ''' Else also asks about replacing data in general rather than naming rates.
    ''' </summary>
    Public Function S_AskRimpiazzoChange() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Replace Echange Rates ? "
            Case "ES"
                Return "Quiere reemplazar los tipos de cambio? "
            Case "PO"
                Return "Você deseja substituir informações?"
            Case "FR"
                Return "Voulez-vous remplacer les taux de change? "
            Case Else
                Return "Sostituisco i dati? "
        End Select
    End Function

    ''' <summary>
    ''' General confirmation before overwriting existing data. Only the ES and PO texts here lack
    ''' the trailing space that most other strings in this module carry.
    ''' </summary>
    Public Function S_SicSostituire() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Do you wish  replace data? "
            Case "ES"
                Return "Quiere reemplazar información?"
            Case "PO"
                Return "Você deseja substituir informações?"
            Case "FR"
                Return "Voulez-vous remplacer les informations? "
            Case Else
                Return "Vuoi sostituire i dati? "
        End Select
    End Function

    ''' <summary>
    ''' Refusal message for a user without rights. The vbCrLf splits the result into two lines, the
    ''' refusal first and the advice to contact the system manager second, wherever the text is
    ''' shown with line breaks honoured.
    ''' </summary>
    Public Function S_NonAutorizzato() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "You are not authorized! " & vbCrLf & "Please ask system manager!!! "
            Case "ES"
                Return "Usted no está autorizado!  " & vbCrLf & " Por favor, pregunte gestor del sistema !!! "
            Case "PO"
                Return "Você não está autorizado!  " & vbCrLf & " Por favor, pergunte gerente do sistema !!! "
            Case "FR"
                Return "Vous n'êtes pas autorisé!  " & vbCrLf & " S'il vous plaît demandez gestionnaire du système !!! "
            Case Else
                Return "Utente non autorizzato! " & vbCrLf & "Contattare l'amministratore di sistema "
        End Select
    End Function

    ''' <summary>
    ''' Yes/no question asking whether to save.
    ''' </summary>
    Public Function S_Salvo() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I save? "
            Case "ES"
                Return "Desea guardar los datos? "
            Case "PO"
                Return "Você quer salvar os dados? "
            Case "FR"
                Return "Voulez-vous enregistrer? "
            Case Else
                Return "Vuoi salvare? "
        End Select
    End Function

    ''' <summary>
    ''' Warning that an e-mail address has not been given.
    ''' </summary>
    Public Function S_MancaMail() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Mail address is missing!!! "
            Case "ES"
                Return "Dirección de correo no se encuentra! "
            Case "PO"
                Return "Mail está faltando!!! "
            Case "FR"
                Return "Mail est manquant!!! "
            Case Else
                Return "Manca indirizzo mail!!! "

        End Select
    End Function

    ''' <summary>
    ''' Prompt telling the user to choose a period before continuing.
    ''' </summary>
    Public Function S_SelPeriodo() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Select the period!!! "
            Case "ES"
                Return "Seleccione el período! "
            Case "PO"
                Return "Selecione o período!!! "
            Case "FR"
                Return "Sélectionnez la période!!! "
            Case Else
                Return "Scegli il Periodo!!! "
        End Select
    End Function

    ''' <summary>
    ''' Asks whether to apply an exchange rate. S_ApplicoCambioReport below asks the follow-up
    ''' question of also applying it to the report.
    ''' </summary>
    Public Function S_ApplicoCambio() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Do you wish apply exchange rate? "
            Case "ES"
                Return "Quiere aplicar el tipo de cambio? "
            Case "PO"
                Return "Você deseja aplicar a taxa de câmbio? "
            Case "FR"
                Return "Voulez-vous appliquer le taux de change? "
            Case Else
                Return "Applico il tasso di cambio? "
        End Select
    End Function

    ''' <summary>
    ''' Follow-up to S_ApplicoCambio that extends the exchange rate to the report. The Italian Case
    ''' Else wording uses "rendiconto" for the report.
    ''' </summary>
    Public Function S_ApplicoCambioReport() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Do you wish apply exchange rate to your report also? "
            Case "ES"
                Return "Quiere aplicar el tipo de cambio al reporte tambien? "
            Case "PO"
                Return "Você deseja aplicar a taxa de câmbio al rapporto? "
            Case "FR"
                Return "Voulez-vous appliquer le taux de change a leu raport? "
            Case Else
                Return "Applico il tasso di cambio anche al rendiconto? "
        End Select
    End Function

    ''' <summary>
    ''' Asks whether to load financial balances. Only the ES branch opens with the Spanish inverted
    ''' question mark.
    ''' </summary>
    Public Function S_CalcoloRiepilogo() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Do you wish to load financial balances? "
            Case "ES"
                Return "¿Desea cargar saldos financieros? "
            Case "PO"
                Return "Deseja carregar saldos financeiros? "
            Case "FR"
                Return "Souhaitez-vous charger des soldes financiers? "
            Case Else
                Return "Carico i Valori Finanziari? "
        End Select
    End Function

    ''' <summary>
    ''' Message shown when a search or load returns no rows, for example "No record were found!!! "
    ''' when Id_LinguaClient is "EN".
    ''' </summary>
    Public Function S_NoRcd() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "No record were found!!! "
            Case "ES"
                Return "Se encontró ningún registro!!! "
            Case "PO"
                Return "Nenhum registro foi encontrado!!! "
            Case "FR"
                Return "Aucun dossier n'a été trouvée!!! "
            Case Else
                Return "Nessun record!!!!! "
        End Select
    End Function

    ''' <summary>
    ''' Warning that the requested budget does not exist. The Italian text ends without exclamation
    ''' marks, unlike the other four.
    ''' </summary>
    Public Function S_NoBudget() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Budget does not exists!!! "
            Case "ES"
                Return "Presupuesto no existe!!! "
            Case "PO"
                Return "O orçamento não existe!!! "
            Case "FR"
                Return "Budget ne existe pas!!! "
            Case Else
                Return "Il Budget non esiste "
        End Select
    End Function

    ''' <summary>
    ''' Warning that the budget item or account has not been given.
    ''' </summary>
    Public Function S_MancaConto() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Budget Item is missing!!! "
            Case "ES"
                Return "Falta el rubro!!! "
            Case "PO"
                Return "Orçamento item está faltando!!! "
            Case "FR"
                Return "Poste budgétaire est manquant!!! "
            Case Else
                Return "Manca il conto!!!  "
        End Select
    End Function

    ''' <summary>
    ''' Warning that the debtor/creditor field is empty. Each language keeps the debtor and creditor
    ''' pair joined by a slash.
    ''' </summary>
    Public Function S_MancaDebitor() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Debitor/Creditor is missing!!! "
            Case "ES"
                Return "Falta el deudor/acreedor!!! "
            Case "PO"
                Return "Falta o devedor/credor!!! "
            Case "FR"
                Return "Débiteur/créancier manquant!!! "
            Case Else
                Return "Manca il Debitore/Creditore!!!  "
        End Select
    End Function

    ''' <summary>
    ''' Asks the user to choose a budget item. Only the EN and Case Else branches say "select". The
    ''' ES, PO and FR branches return exactly the same strings as S_MancaConto, so in those
    ''' languages both functions show identical text.
    ''' </summary>
    Public Function S_ScegliConto() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Select Budget Item!!! "
            Case "ES"
                Return "Falta el rubro!!! "
            Case "PO"
                Return "Orçamento item está faltando!!! "
            Case "FR"
                Return "Poste budgétaire est manquant!!! "
            Case Else
                Return "Scegli il conto!!!  "
        End Select
    End Function

    ''' <summary>
    ''' Asks for either a budget item or a badge. The word "Badge" is left untranslated in all five
    ''' texts.
    ''' </summary>
    Public Function S_ScegliQualcosa() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Select Budget Item Or Badge !!! "
            Case "ES"
                Return "Falta el rubro y el Badge!!! "
            Case "PO"
                Return "Orçamento y Badge está faltando!!! "
            Case "FR"
                Return "Poste budgétaire ou Badgeest manquant!!! "
            Case Else
                Return "Scegli un conto Oppure un Badge!!!  "
        End Select
    End Function

    ''' <summary>
    ''' Warning that no project has been given.
    ''' </summary>
    Public Function S_MancaProgetto() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Project is missing!!! "
            Case "ES"
                Return "Falta el proyecto!!! "
            Case "PO"
                Return "Projecto está faltando!!! "
            Case "FR"
                Return "Projet est manquant!!! "
            Case Else
                Return "Manca il progetto!!!  "
        End Select
    End Function

    ''' <summary>
    ''' Warning that the budget line is missing. The ES branch mentions both the item and the
    ''' project, while the others name only the budget line.
    ''' </summary>
    Public Function S_MancaProgettoBL() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Budget Line is missing!!! "
            Case "ES"
                Return "Falta el Rubro y el proyecto!!! "
            Case "PO"
                Return "Orçamento está faltando!!! "
            Case "FR"
                Return "Budget Line est manquant!!! "
            Case Else
                Return "Manca Budget Line!!!  "
        End Select
    End Function

    ''' <summary>
    ''' Warning that the currency is missing.
    ''' </summary>
    Public Function S_MancaValuta() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Currency is missing!!! "
            Case "ES"
                Return "Moneda falta!!! "
            Case "PO"
                Return "Moeda está faltando !!! "
            Case "FR"
                Return "Devise manque !!! "
            Case Else
                Return "Manca la Valuta!!!  "
        End Select
    End Function

    ''' <summary>
    ''' Returns a fragment rather than a full sentence, padded with spaces on both ends. It can
    ''' therefore sit between two values, so "12" &amp; S_RegDel() &amp; "X" with Id_LinguaClient =
    ''' "EN" gives "12 record dated  X" with no extra separators.
    ''' </summary>
    Public Function S_RegDel() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return " record dated  "
            Case "ES"
                Return " registro con fecha  "
            Case "PO"
                Return " ficha datada  "
            Case "FR"
                Return " fiche datée  "
            Case Else
                Return " registrazione del  "
        End Select
    End Function

    ''' <summary>
    ''' Warning that the branch or office is missing. ES and FR say "office", EN says "branch" and
    ''' Italian says "sede".
    ''' </summary>
    Public Function S_MancaSede() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Branch is missing!!! "
            Case "ES"
                Return "Oficina falta!!! "
            Case "PO"
                Return "O Office está faltando !!! "
            Case "FR"
                Return "Bureau manque !!! "
            Case Else
                Return "Manca la sede!!!  "
        End Select
    End Function

    ''' <summary>
    ''' Notice that the project already has entries in the accounts. It is returned as a plain
    ''' string with no question attached.
    ''' </summary>
    Public Function S_InfoProgUsato() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "This project has records in your book-keeping!!!!! "
            Case "ES"
                Return "Este proyecto cuenta con registros de contabilidad!!! "
            Case "PO"
                Return "Este projeto tem registros na contabilidade !!! "
            Case "FR"
                Return "Ce projet a des dossiers en tenue de livres !!! "
            Case Else
                Return "Progetto gestito in contabilità!!!!!  "
        End Select
    End Function

    ''' <summary>
    ''' Completion notice in two lines joined by vbCrLf. The first line says the entries are done,
    ''' and the second asks the user to note the record numbers and press OK.
    ''' </summary>
    Public Function S_RegistraOk() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Records are completed.. " & vbCrLf & "Keep Record Nr. and press OK  "
            Case "ES"
                Return "Los registros se completaron ..  " & vbCrLf & "Mantenga Registro Nr. y pulse OK  "
            Case "PO"
                Return "Os registros são concluída ..  " & vbCrLf & "Mantenha Gravar Nr. e pressione OK "
            Case "FR"
                Return "Les dossiers sont complétés ..  " & vbCrLf & "Gardez la fiche Nr. et appuyez sur OK "
            Case Else
                Return "Registrazione completa..... " & vbCrLf & "Prendi nota dei numeri di registrazioe e clicca OK "
        End Select
    End Function

    ''' <summary>
    ''' Prompt asking the user to pick between debit and credit.
    ''' </summary>
    Public Function S_DebitoCredito() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Select Debit or Credit "
            Case "ES"
                Return "Seleccione débito o de crédito "
            Case "PO"
                Return "Escolha um débito ou crédito "
            Case "FR"
                Return "Sélectionnez débit ou de crédit "
            Case Else
                Return "Seleziona Debito o Credito "
        End Select
    End Function

    ''' <summary>
    ''' Generic amount error. The Italian Case Else text is narrower and speaks of an error in
    ''' reported amounts.
    ''' </summary>
    Public Function S_ErrImporto() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Amount is wrong! "
            Case "ES"
                Return "Importe que está mal! "
            Case "PO"
                Return "Montante é errado! "
            Case "FR"
                Return "Montant est faux! "
            Case Else
                Return "Errore importi rendicontati! "
        End Select
    End Function

    ''' <summary>
    ''' Warning that the total reported exceeds the total spent. The four foreign texts name the
    ''' donor, while the Italian one only compares the total with the amount spent.
    ''' </summary>
    Public Function S_SpesoEccessivo() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Total Amount reported to Donor  exceeds Total spent "
            Case "ES"
                Return "Monto total reportado Donantes excede total consumido "
            Case "PO"
                Return "Valor Total relatado para Donor excede total gasto "
            Case "FR"
                Return "Montant total rapporté donateurs dépasse total dépensé "
            Case Else
                Return "Il Totale è maggiore dello speso.... "
        End Select
    End Function

    ''' <summary>
    ''' Message for a locked record that cannot be edited. The wording is the same idea in all five
    ''' languages: changes are refused.
    ''' </summary>
    Public Function S_RcdLocked() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Record is locked, changes are not allowed !!!!  "
            Case "ES"
                Return "Registro está bloqueado, no está autorizado ningún cambio !!!! "
            Case "PO"
                Return "Registro está bloqueado, qualquer mudança não está autorizado !!!! "
            Case "FR"
                Return "Enregistrement est verrouillé, tout changement est pas autorisé !!!! "
            Case Else
                Return "Record Bloccato, non è possibile correggere !!!!! "
        End Select
    End Function

    ''' <summary>
    ''' Keyboard hint for Ctrl+A. The key combination text "&lt;Ctrl&gt; + A" is identical in every
    ''' language, and only the action word after it is translated.
    ''' </summary>
    Public Function S_InfoCtrlA_Add() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + A to Add "
            Case "ES"
                Return "<Ctrl> + A para Añadir "
            Case "PO"
                Return "<Ctrl> + A para adicionar "
            Case "FR"
                Return "<Ctrl> + A à Ajouter "
            Case Else
                Return "<Ctrl> + A per Aggiungere "
        End Select
    End Function

    ''' <summary>
    ''' Keyboard hint for Ctrl+D, described in every language as clearing or resetting the list.
    ''' </summary>
    Public Function S_InfoCtrlD_Del() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + D to Clear list "
            Case "ES"
                Return "<Ctrl> + D Borrar la lista  "
            Case "PO"
                Return "<Ctrl> + D para lista clara "
            Case "FR"
                Return "<Ctrl> + D pour Effacer la liste "
            Case Else
                Return "<Ctrl> + D Azzera elenco  "
        End Select
    End Function

    ''' <summary>
    ''' Keyboard hint for Ctrl+Z, which selects all rows. It pairs with S_InfoCtrlX_UnSelectAll,
    ''' which describes the reverse action.
    ''' </summary>
    Public Function S_InfoCtrlZ_SelectAll() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + Z to select all rows  "
            Case "ES"
                Return "<Ctrl> + Z para seleccionar todas las filas "
            Case "PO"
                Return "<Ctrl> + Z para selecionar todas as linhas "
            Case "FR"
                Return "<Ctrl> + Z pour sélectionner toutes les lignes "
            Case Else
                Return "<Ctrl> + Z per selezionare tutto "
        End Select
    End Function

    ''' <summary>
    ''' Keyboard hint for Ctrl+X, which clears the selection of all rows. It is the counterpart of
    ''' S_InfoCtrlZ_SelectAll.
    ''' </summary>
    Public Function S_InfoCtrlX_UnSelectAll() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + X to Undo selection of all  rows "
            Case "ES"
                Return "<Ctrl> + X para anular la selección de todas las filas "
            Case "PO"
                Return "<Ctrl> + X para desfazer seleção de todas as linhas "
            Case "FR"
                Return "<Ctrl> + X pour annuler la sélection de toutes les lignes "
            Case Else
                Return "<Ctrl> + X per deselezionare tutto "
        End Select
    End Function

    ''' <summary>
    ''' Keyboard hint for Ctrl+N, which removes an entry. The ES and PO branches return the same
    ''' string, and the Italian text carries extra trailing spaces.
    ''' </summary>
    Public Function S_InfoCtrlN_Rem() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + N to Remove "
            Case "ES"
                Return "<Ctrl> + N para eliminar "
            Case "PO"
                Return "<Ctrl> + N para eliminar "
            Case "FR"
                Return "<Ctrl> + N pour éliminer "
            Case Else
                Return "<Ctrl> + N per Rimuovere   "
        End Select
    End Function

End Module
