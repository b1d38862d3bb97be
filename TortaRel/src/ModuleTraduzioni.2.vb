' Returns user-facing message text in the language chosen by the shared Id_LinguaClient code, with
' one parameterless function per message. Each function compares that code with EN, ES, PO and FR
' and returns the matching string. Any other value falls through to Case Else and yields the
' Italian text, so Italian is the default language. No function keeps state or changes
' Id_LinguaClient, so a language switch between calls shows up on the next call. Many strings end
' in a space so callers can join further text straight after them.
Partial Module ModuleTraduzioni
    Public Function S_MancaMail() As String
        ' On Error Resume Next makes a runtime error continue with the following statement instead
        ' of reaching the caller. A function that then ends without running a Return yields
        ' Nothing, the default value for String, so callers get no exception from these lookups.
        On Error Resume Next

        ' Only the four listed codes get a translation. For example, a code of "DE" matches no
        ' Case and returns the Italian line under Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                Return "Mail address is missing!!! "
            Case "ES"
                Return "Dirección de correo no se encuentra! "
            Case "PO"
                Return "Mail está faltando!!! "
            Case "FR"
                Return "Mail est manquant!!! "
            ' Case Else is the Italian fallback for every code other than the four above, and the
            ' same fallback is used by every function in this module.
            Case Else
                Return "Manca indirizzo mail!!! "
        End Select
    End Function

    ''' <summary>
    ''' A prompt asking the user to choose a period. The strings end in exclamation marks and a
    ''' space, the same pattern as the other warning texts here.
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
    ''' Phrased as a question, unlike the warnings around it, so the text suits a yes/no prompt
    ''' about applying the exchange rate.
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
    ''' Another question text. The Italian fallback asks about loading financial values, while EN,
    ''' ES, PO and FR speak of financial balances.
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
    ''' The Italian fallback ends with five exclamation marks, while the other languages end with
    ''' three. Callers that compare or measure the returned text must not assume the languages have
    ''' the same length or punctuation.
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
    ''' Unlike the other four languages, the Italian fallback has no exclamation marks and ends with
    ''' a single space.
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
    ''' The Italian fallback ends with two trailing spaces, one more than most other strings.
    ''' Concatenated output therefore spaces a little differently in Italian.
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
    ''' For ES, PO and FR this returns the same text as S_MancaConto. Only the EN and Italian
    ''' wording differ from that function, so changing those three languages in one function does
    ''' not change the other.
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
    ''' The FR string has no space between "Badge" and "est". The text is returned as it stands,
    ''' with nothing added at run time.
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
    ''' Same shape as the other missing-field warnings: the message in the chosen language followed
    ''' by exclamation marks and trailing space.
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
    ''' The PO and FR strings put a space before the exclamation marks, while the ES string does
    ''' not.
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
    ''' Unlike the full messages, this is a fragment with a space at both ends. It is meant to sit
    ''' between two values. For example, "12" &amp; S_RegDel() &amp; "X" in English gives "12 record
    ''' dated  X", with two spaces before X because the fragment ends with two.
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
    ''' The PO text uses the English word "Office" for the branch, while the other languages each
    ''' use their own word.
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
    ''' The EN and Italian texts end with five exclamation marks, while ES, PO and FR end with
    ''' three.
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
    ''' Each string embeds vbCrLf, so the returned text has two lines. The first line confirms
    ''' completion, and the second tells the user to note the record numbers before pressing OK.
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
    ''' No exclamation marks here. Each string is a plain instruction ending in one space.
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
    ''' The Italian fallback speaks of an error in the reported amounts, while the other languages
    ''' only say that the amount is wrong.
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
    ''' The EN text contains a double space before "exceeds", and it is returned unchanged.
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
                Return "Il totale è maggiore dello speso.... "
        End Select

    End Function


    ''' <summary>
    ''' Warns that a locked record cannot be edited. The Italian fallback ends with five exclamation
    ''' marks and one space, while EN ends with four and two spaces.
    ''' </summary>
    Public Function S_RcdLocked() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Record is locked, any change is not authorized !!!!  "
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
    ''' Keyboard hint for Ctrl+A. The same key also appears in S_InfoCtrlA_Checked with a different
    ''' action, so the function chosen decides what the user is told the key does.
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
    ''' Ctrl+D hint worded as clearing the list. S_InfoCtrlD_Delete describes the same key as
    ''' deleting, so the two are not interchangeable.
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
    ''' Ctrl+Z hint for selecting all rows. S_InfoCtrlZ_FlagtAll gives the same key a flagging
    ''' meaning.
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
    ''' Ctrl+X hint for undoing the selection. It is the counterpart of S_InfoCtrlZ_SelectAll, while
    ''' S_InfoCtrlX_UnFlagAll gives the same key an unflagging meaning.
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
    ''' Ctrl+D hint worded as deleting. The EN and Italian strings end with three spaces, while the
    ''' other languages end with one.
    ''' </summary>
    Public Function S_InfoCtrlD_Delete() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + D To Delete   "
            Case "ES"
                Return "<Ctrl> + D para eliminar "
            Case "PO"
                Return "<Ctrl> + D para excluir "
            Case "FR"
                Return "<Ctrl> + D pour supprimer "
            Case Else
                Return "<Ctrl> + D Per cancellare   "
        End Select
    End Function


    ''' <summary>
    ''' Ctrl+Z hint for flagging every row. Its question counterpart is S_Ask_FlagAll.
    ''' </summary>
    Public Function S_InfoCtrlZ_FlagtAll() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + Z to Flag all rows "
            Case "ES"
                Return "<Ctrl> + Z para marcar todas las filas "
            Case "PO"
                Return "<Ctrl> + Z para marcar todas as linhas "
            Case "FR"
                Return "<Ctrl> + Z pour marquer toutes les lignes "
            Case Else
                Return "<Ctrl> + Z per spuntare tutte le righe "
        End Select
    End Function

    ''' <summary>
    ''' Question text with no trailing space, unlike the hint strings. The PO string is the only one
    ''' here that ends in a space after the question mark.
    ''' </summary>
    Public Function S_Ask_FlagAll() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Enter Flag in all rows ?"
            Case "ES"
                Return "Marcar todas las filas ?"
            Case "PO"
                Return "Marcar todas as linhas ? "
            Case "FR"
                Return "Marquer toutes les lignes ?"
            Case Else
                Return "Vuoi spuntare tutte le righe ?"
        End Select
    End Function


    ''' <summary>
    ''' Asks whether to select all rows. ES, PO and FR only say "all rows?", while EN and Italian
    ''' include the verb.
    ''' </summary>
    Public Function S_Ask_SelectAll() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Select  all rows ?"
            Case "ES"
                Return "Todas las filas ?"
            Case "PO"
                Return "Todas as linhas ? "
            Case "FR"
                Return "Toutes les lignes ?"
            Case Else
                Return "Vuoi selezionare tutte le righe ?"
        End Select
    End Function


    ''' <summary>
    ''' Asks whether to verify the entries and flag them automatically. Like the other question
    ''' texts, it ends with a question mark and no trailing space.
    ''' </summary>
    Public Function S_Ask_ChechAndFlag() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Would you like verify and enter check automatically?"
            Case "ES"
                Return "Te gustaría verificar y entrar compruebe automáticamente?"
            Case "PO"
                Return "Você gostaria de verificar e entrar verificar automaticamente?"
            Case "FR"
                Return "Voulez-vous vérifier et entrer vérifier automatiquement?"
            Case Else
                Return "Verifico i movimenti caricati e li spunto automaticamente?"
        End Select
    End Function

    ''' <summary>
    ''' Asks whether to remove the flag from every row. It pairs with S_Ask_FlagAll, and PO is again
    ''' the only string with a trailing space.
    ''' </summary>
    Public Function S_Ask_UnFlagtAll() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Remove Flag in all rows ?"
            Case "ES"
                Return "Quite la marca de todas las filas ?"
            Case "PO"
                Return "Retire a marca de verificação em todas as linhas ? "
            Case "FR"
                Return "Retirez la coche dans tous les mouvements ?"
            Case Else
                Return "Vuoi togliere la spunta a tutte le righe ?"
        End Select
    End Function

    ''' <summary>
    ''' Ctrl+X hint for removing the flag from all rows. ES, PO, FR and Italian refer to movements,
    ''' while EN refers to rows.
    ''' </summary>
    Public Function S_InfoCtrlX_UnFlagAll() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + X to remove Flag from  all  rows "
            Case "ES"
                Return "<Ctrl> + X Quite la marca de verificación en todos los movimientos "
            Case "PO"
                Return "<Ctrl> + X Retire a marca de verificação em todos os movimentos "
            Case "FR"
                Return "<Ctrl> + X Retirez la coche dans tous les mouvements "
            Case Else
                Return "<Ctrl> + X per Annullare la spunta a tutti i movimenti "
        End Select
    End Function

    ''' <summary>
    ''' Ctrl+A hint for the checked records. The EN and Italian strings end with three spaces, while
    ''' ES, PO and FR end with one.
    ''' </summary>
    Public Function S_InfoCtrlA_Checked() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + A Checked Records   "
            Case "ES"
                Return "<Ctrl> + A Los movimientos comprobado "
            Case "PO"
                Return "<CTRL> + A Movimentos comprobado "
            Case "FR"
                Return "<Ctrl> + A Mouvements vérifier "
            Case Else
                Return "<Ctrl> + A Movimenti spuntati   "
        End Select
    End Function


End Module
