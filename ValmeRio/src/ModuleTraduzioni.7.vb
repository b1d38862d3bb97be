' Supplies the user-facing message texts of an accounting program, one parameterless function per
' message, each choosing its wording from the shared Id_LinguaClient value. Every function follows
' one pattern: a Select Case matches the codes EN, ES, PO and FR and returns English, Spanish,
' Portuguese or French text, while any other code falls to Case Else and gets the Italian text.
' The functions keep no state of their own and can be called in any order, so the language shown
' depends only on Id_LinguaClient at the moment of the call. As members of a module they are
' called without qualification, and most texts end in a space so callers can append a value or
' another message.
Partial Module ModuleTraduzioni

    ''' <summary>
    ''' Warns that a required field is empty. The Spanish text has no trailing space and the Italian
    ''' one has two, so anything a caller appends, such as a field name, is spaced differently in
    ''' each language.
    ''' </summary>
    Public Function S_MancaCampoObbl() As String
        ' With On Error Resume Next no exception leaves the function. If a runtime error kept
        ' every Return from running, the function would end without a value and the caller would
        ' get Nothing instead of a string. The same line opens each function below.
        On Error Resume Next
        ' Id_LinguaClient is read once per call, so a language switch applies from the next
        ' message requested. A Nothing string compares equal to an empty string in Visual Basic,
        ' matches no listed code and takes the Italian branch.
        Select Case Id_LinguaClient
            Case "EN"
                Return "Value is missing "
            Case "ES"
                Return "Falta valore"
            Case "PO"
                Return "Falta campo obrigatório "
            Case "FR"
                Return "Champ obligatoire manquant "
            ' Italian is the fallback for every code except these four, so adding a language means
            ' adding a Case here and in each sibling function.
            Case Else
                Return "Manca Campo Obbligatorio  "
        End Select
    End Function
    ''' <summary>
    ''' Title for recording a cash compensation. Every variant ends in a space, so a caller can
    ''' append detail such as a record number directly.
    ''' </summary>
    Public Function S_InfoCompensazioneCash() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Registration of Cash Compensation "
            Case "ES"
                Return "Registro de Compensación en Efectivo "
            Case "PO"
                Return "Registo de dinheiro Compensação "
            Case "FR"
                Return "Enregistrement de compensazion de argent "
            Case Else
                Return "Registrazione di Compensazione Incasso "
        End Select
    End Function
    ''' <summary>
    ''' Duplicate tax identifier. It pairs with S_WaronPIVAEsiste below, which reports a duplicate
    ''' VAT number, so a form that checks both fields can report each one separately.
    ''' </summary>
    Public Function S_WaronCFEsiste() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "TIN Number already exists "
            Case "ES"
                Return "Número TIN ya existe "
            Case "PO"
                Return "Número TIN já existe "
            Case "FR"
                Return "Numéro de Tax existe déjà "
            Case Else
                Return "Codice Fiscale già inserito "
        End Select
    End Function
    Public Function S_WaronPIVAEsiste() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "VAT Number already exists "
            Case "ES"
                Return "Número IVA ya existe "
            Case "PO"
                Return "Número IVA já existe "
            Case "FR"
                Return "Numéro de TVA existe déjà "
            Case Else
                Return "Partita Iva già inserita!!! "
        End Select
    End Function
    ''' <summary>
    ''' Prompt shown when no row is selected for checking. The Italian text asks for the row to
    ''' reconcile, while the other languages say check or view.
    ''' </summary>
    Public Function S_QSelRigaCheck() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Select row to check!!!! "
            Case "ES"
                Return "Seleccione la fila para ver !!!! "
            Case "PO"
                Return "Selecionar linha para Verificar !!!! "
            Case "FR"
                Return "Sélectionnez la ligne pour vérifier !!!! "
            Case Else
                Return "Scegli la riga da conciliare!!!! "
        End Select
    End Function

    ''' <summary>
    ''' Refusal saying only the expenditures may be changed. The Italian text narrows this to the
    ''' charges of the project.
    ''' </summary>
    Public Function S_WornSoloOneriProg() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "You may change only the expenditures!!!! "
            Case "ES"
                Return "Usted puede cambiar sólo los gastos !!!! "
            Case "PO"
                Return "Você pode alterar somente os gastos !!!! "
            Case "FR"
                Return "Vous pouvez modifier uniquement les dépenses !!!! "
            Case Else
                Return "E' possibile correggere solo gli oneri del progetto!!!! "
        End Select
    End Function
    ''' <summary>
    ''' Generic wrong-data warning. Only the Italian branch runs to two lines, and its second line
    ''' states that the classification of balance-sheet accounts cannot be changed.
    ''' </summary>
    Public Function S_WrongQuadroBil() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Wrong Data, pay attention please!! "
            Case "ES"
                Return "Datos incorrectos, cuidado !!!! "
            Case "PO"
                Return "Dados incorretos, cuidado !!!! "
            Case "FR"
                Return "Des données incorrectes, attention !!!! "
            Case Else
                ' vbCrLf inserts a line break, so a message box shows the reason on its own line
                ' under "Dati Errati".
                Return "Dati Errati" & vbCrLf & "Non è possibile modificare la classificazione dei conti patrimoniali!!!! "
        End Select
    End Function
    ''' <summary>
    ''' Refuses direct editing of recorded entries and points the user to the bookkeeping correction
    ''' forms.
    ''' </summary>
    Public Function S_WornNoCorrNGORCD() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "You can not edit these records! Use bookkeeping  correction forms  "
            Case "ES"
                Return "No puede editar grabaciones! Utilice la corrección de la contabilidad "
            Case "PO"
                Return "Você não pode editar gravações! Use a correção de escrituração  "
            Case "FR"
                Return "Vous ne pouvez pas éditer des enregistrements! Utilisez correction de comptabilité "
            Case Else
                Return "Non è possibile modificare le registrazioni!  Utilizzare la correzione contabilità "
        End Select
    End Function
    ''' <summary>
    ''' Informs the user that only income and expense entries can be split across projects by this
    ''' procedure.
    ''' </summary>
    Public Function S_InfoSoloRipSpese() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "This procedure is used to divert to projects only Income and Expenses "
            Case "ES"
                Return "Con este procedimiento se puede desviar a los proyectos sólo Ingresos y Gastos "
            Case "PO"
                Return "Este procedimento pode desviar para projectos única Receitas e Despesas "
            Case "FR"
                Return "Cette procédure peut détourner à des projets ne Revenus et dépenses "
            Case Else
                Return "Con questa procedura possono essere ripartiti solo Oneri e Proventi "
        End Select
    End Function
    ''' <summary>
    ''' Shortcut hint for Ctrl+E. The key name is part of the text, so it reads the same in every
    ''' language while the description is translated.
    ''' </summary>
    Public Function S_RipPag() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + E - To divert payments to projects "
            Case "ES"
                Return "<Ctrl> + E - Desviar el pago a los proyectos "
            Case "PO"
                Return "<Ctrl> + E - Desviar pagamento para projectos  "
            Case "FR"
                Return "<Ctrl> + E - Détourner à des projets ne Revenus et dépenses "
            Case Else
                Return "<Ctrl> + E - Ripartisci il movimento patrimoniale "
        End Select
    End Function
    ''' <summary>
    ''' Warns that a badge must be provided. The Italian wording asks the user to choose one.
    ''' </summary>
    Public Function S_WarnBadge() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Badge is requested "
            Case "ES"
                Return "Se solicita Badge "
            Case "PO"
                Return "Badge é solicitada "
            Case "FR"
                Return "Badge est demandé "
            Case Else
                Return "Scegli il Badge "
        End Select
    End Function
    ''' <summary>
    ''' Refuses adding rows and tells the user to amend the existing ones instead.
    ''' </summary>
    Public Function S_WarnNonSiPuòAggiungere() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Add new records is not allowed, amend these are existing "
            Case "ES"
                Return "Añadir nuevos registros no se permite, modificar estas son existentes "
            Case "PO"
                Return "Adicionar novos registros não é permitido, alterar estes são existente "
            Case "FR"
                Return "Ajouter de nouveaux records ne sont pas autorisés, modifier ces sont existants "
            Case Else
                Return "Non è possibile aggiungere righe, correggi quelle esistenti! "
        End Select
    End Function
    ''' <summary>
    ''' Refuses changes to a temporary entry by the current user. Only the Italian text names it as
    ''' the temporary journal.
    ''' </summary>
    Public Function S_WarnNonCorrTempPD() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "You are not authorized to modify this temporary record "
            Case "ES"
                Return "Usted no está autorizado a modificar este registro temporal "
            Case "PO"
                Return "Você não está autorizado a modificar este registro temporário "
            Case "FR"
                Return "Vous n'êtes pas autorisé à modifier cette fiche temporaire "
            Case Else
                Return "Non puoi correggere la Prina Nota Temporanea "
        End Select
    End Function

    ''' <summary>
    ''' Refusal used when the record was entered at a higher-level office. The Italian text makes
    ''' the hierarchy explicit, where the other languages say main office.
    ''' </summary>
    Public Function S_WarnLivelloSuperiore() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Action is not allowed, Record entered by main office "
            Case "ES"
                Return "La acción no se permite, Record entró por la oficina principal "
            Case "PO"
                Return "Ação não é permitido, Record entrou pelo escritório principal "
            Case "FR"
                Return "Action est pas autorisé, Record entré par le bureau principal "
            Case Else
                Return "Attività non autorizzata, la registrazione è inserita in una sede di livello superiore "
        End Select
    End Function
    ''' <summary>
    ''' Status notice that the record is already checked in bookkeeping. The three exclamation marks
    ''' in the non-Italian texts follow a space, whereas the Italian ones follow the word directly.
    ''' </summary>
    Public Function S_InfoRcdSpuntato() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Record is checked in bookkeeping !!! "
            Case "ES"
                Return "Este registro está marcado en la contabilidad !!! "
            Case "PO"
                Return "Registro é verificado na escrituração  !!! "
            Case "FR"
                Return "Cet enregistrement est signalé dans la comptabilité  !!! "
            Case Else
                Return "Registrazione già controllata in contabilità!!!! "
        End Select
    End Function
    ''' <summary>
    ''' Status notice that the record has been split or diverted. Only the non-Italian texts mention
    ''' another account.
    ''' </summary>
    Public Function S_InfoRcdDiverted() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Record diverted to other account !!! "
            Case "ES"
                Return "Registro desviado a otra cuenta!!! "
            Case "PO"
                Return "Registro desviado para outra conta  !!! "
            Case "FR"
                Return "Enregistrement détourné vers un autre compte  !!! "
            Case Else
                Return "Registrazione  ripartita !!!! "
        End Select
    End Function
    ''' <summary>
    ''' Refuses changing a system-generated entry. The translations also mention cancellation, which
    ''' the Italian text leaves out.
    ''' </summary>
    Public Function S_WArnSyStemRecordDontTouch() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "System Registration is protected from changes and cancellations "
            Case "ES"
                Return "Registro del sistema está protegido de los cambios y cancelaciones "
            Case "PO"
                Return "Registro sistema está protegido contra alterações e cancelamentos "
            Case "FR"
                Return "Enregistrement du système est protégé contre les changements et annulations "
            Case Else
                Return "Registrazione di sistema, non è possibile modificarla "
        End Select
    End Function
    ''' <summary>
    ''' Ctrl+Q hint for moving the entry into the committed residue. It shares the key with
    ''' S_InfoCtrlQ_MoveProject, so the caller decides which hint fits the current screen.
    ''' </summary>
    Public Function S_InfoCtrlQ_MoveResiduoImpegnato() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + Q to move the logging to Residue Busy "
            Case "ES"
                Return "<Ctrl> + Q para mover el registro hasta el residuo Ocupado "
            Case "PO"
                Return "<Ctrl> + Q para mover o log para Resíduo Busy "
            Case "FR"
                Return "<Ctrl> + Q pour passer l'enregistrement au Résidu Occupé "
            Case Else
                Return "<Ctrl> + Q per spostare la registrazione nel Residuo Impegnato "
        End Select
    End Function
    ''' <summary>
    ''' Ctrl+Q hint for changing the project. The English text has no trailing space, unlike the
    ''' other variants.
    ''' </summary>
    Public Function S_InfoCtrlQ_MoveProject() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + Q to change project"
            Case "ES"
                Return "<Ctrl> + Q para cambiar proyecto "
            Case "PO"
                Return "<Ctrl> + Q para mudar Projeto "
            Case "FR"
                Return "<Ctrl> + Q pour changer Projet "
            Case Else
                Return "<Ctrl> + Q per cambiare progetto di rendicontazione "
        End Select
    End Function
    ''' <summary>
    ''' Duplicate-project warning, returned as a single line in every language.
    ''' </summary>
    Public Function S_WarnProjExists() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Project already exists "
            Case "ES"
                Return "Proyecto ya existe "
            Case "PO"
                Return "Projeto já existe "
            Case "FR"
                Return "Projet existe déjà "
            Case Else
                Return "Progetto già caricato "
        End Select
    End Function
    ''' <summary>
    ''' Warns that the contract is missing. The Spanish and Portuguese branches return identical
    ''' text.
    ''' </summary>
    Public Function S_WarnContractMissing() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Contract is missing !! "
            Case "ES"
                Return "Falta contrato !! "
            Case "PO"
                Return "Falta contrato !! "
            Case "FR"
                Return "Contrat manquant !! "
            Case Else
                Return "Manca il Contratto !!! "
        End Select
    End Function
    ''' <summary>
    ''' Two-line warning about a contract number used more than once. The ES, PO and FR second lines
    ''' begin with a space after vbCrLf, so they show slightly indented. The Italian text says the
    ''' budget cannot then be loaded correctly.
    ''' </summary>
    Public Function S_WarnNrContrattoProgetto() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Agreement Number already entered!!! " & vbCrLf &
                        "Budget should not be properly created!!!!! "
            Case "ES"
                Return "Número de Contrato ya entró !!!  " & vbCrLf &
                       " El presupuesto no debe crearse correctamente !!!!! "
            Case "PO"
                Return "Número acordo já entrou !!!  " & vbCrLf &
                        " Orçamento não deve ser criado corretamente !!!!! "
            Case "FR"
                Return "Nombre d'accord est déjà entré !!!  " & vbCrLf &
                        " Budget ne doit pas être créée correctement !!!!! "
            Case Else
                ' The trailing & with the line break lets the expression continue on the next
                ' line, producing one string with an embedded vbCrLf.
                Return "Numero di contratto utilizzato più volte!!!!! " & vbCrLf &
                        "Il Budget non potrà essere caricato correttamente. "
        End Select
    End Function
    ''' <summary>
    ''' Two-line notice that printing requires converting the accounting, because the budget is in a
    ''' foreign currency. The Italian text specifies a currency other than the euro.
    ''' </summary>
    Public Function S_WarnDeviConvertireInValuta() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "For printing you must convert the accounting !!!!  " & vbCrLf &
                        " The budget is in foreign currency. "
            Case "ES"
                Return "Para la impresión debe convertir el contable !!!!  " & vbCrLf &
                            " El presupuesto es en moneda extranjera. "
            Case "PO"
                Return "Para a impressão de que você deve converter a contabilização !!!!  " & vbCrLf &
                            " O orçamento é em moeda estrangeira. "
            Case "FR"
                Return "Pour l'impression, vous devez convertir la comptabilité !!!!  " & vbCrLf &
                            " Le budget est en devises étrangères. "
            Case Else
                Return "Per la stampa devi convertire la contabilità!!!! " & vbCrLf &
                            "Il budget è in Valuta diversa dall'euro. "

        End Select
    End Function
    ''' <summary>
    ''' Warns against mixing projects in one entry. The EN, PO and FR texts are joined with &amp;
    ''' but no vbCrLf, so they display as a single line. The Italian text only forbids loading two
    ''' projects together.
    ''' </summary>
    Public Function S_WarnOneProjectPerRec() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "In the same records you may enter only one project " &
                        "and NGOs accounts "
            Case "ES"
                Return "En los mismos registros puede introducir sólo las cuentas de uno de los proyectos y ONG "
            Case "PO"
                Return "Nos mesmos registros que você pode inserir apenas um projeto " &
                     "e ONGs contas "
            Case "FR"
                Return "Dans les mêmes documents que vous pouvez entrer uniquement les comptes du une projet " &
                        "et  ONG "
            Case Else
                Return "Non è possibile caricare due progetti insieme!! "
        End Select
    End Function
    ''' <summary>
    ''' Date rule message: the invoice date may not be later than the registration date.
    ''' </summary>
    Public Function S_WarnDataFattura() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Invoice Date may not follow entering date!!! "
            Case "ES"
                Return "La fecha de Factura  no puede seguir a la fecha de entrar !!! "
            Case "PO"
                Return "Data da fatura não pode seguir entrando data !!! "
            Case "FR"
                Return "Date de Facture peut ne pas suivre la date entrant !!! "
            Case Else
                Return "La data fattura non può essere maggiore della data di registrazione "
        End Select
    End Function
    ''' <summary>
    ''' Plain refusal text. The next two functions open with the same first line and add a second
    ''' line that gives the reason.
    ''' </summary>
    Public Function S_WarnNonConsentito() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "This action is not allowed!!! "
            Case "ES"
                Return "No se permite esta acción !!! "
            Case "PO"
                Return "Não é permitida esta acção !!! "
            Case "FR"
                Return "Cette action est pas autorisé !!! "
            Case Else
                Return "Questa operazione non è consentita!!!! "
        End Select
    End Function
    ''' <summary>
    ''' Refusal because the balance in the currency is not zero. The Portuguese second line has no
    ''' trailing dots, unlike the other languages.
    ''' </summary>
    Public Function S_WarnNonConsentitoSaldoNo0() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "This action is not allowed.... " & vbCrLf &
                           "Balance in Currency is not zero...."
            Case "ES"
                Return "No se permite esta acción.... " & vbCrLf &
                      "El monto en la moneda no es igual a cero....."
            Case "PO"
                Return "Não é permitida esta acção.... " & vbCrLf &
                     "O valor na moeda não é igual a zero"
            Case "FR"
                Return "Cette action est pas autorisé.... " & vbCrLf &
                        "Le montant en devise n'est pas égal à zéro...."
            Case Else
                Return "Questa operazione non è consentita.... " & vbCrLf &
                        "Il saldo in Valuta non è zero..."
        End Select
    End Function
    ''' <summary>
    ''' Refusal that asks the user to filter by currency first, with the instruction on the second
    ''' line.
    ''' </summary>
    Public Function S_WarnNonConsentitoSaldo() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "This action is not allowed.... " & vbCrLf &
                           "Filter by currency!!"
            Case "ES"
                Return "No se permite esta acción.... " & vbCrLf &
                      "Filtrar por moneda!!"
            Case "PO"
                Return "Não é permitida esta acção.... " & vbCrLf &
                     "Filtro  moeda!!"
            Case "FR"
                Return "Cette action est pas autorisé.... " & vbCrLf &
                        "Filtres la monnaie!!"
            Case Else
                Return "Questa operazione non è consentita.... " & vbCrLf &
                        "Filtra per Valuta!!"
        End Select
    End Function
    ''' <summary>
    ''' Label for an exchange-difference record number. Every variant ends in whitespace so the
    ''' number can be appended directly.
    ''' </summary>
    Public Function S_InfoRcdNrDC() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Exchange difference Record Number  "
            Case "ES"
                Return "Diferencia de cambio Número De Registro  "
            Case "PO"
                Return "Diferença de câmbio  Número do Registro "
            Case "FR"
                Return "L'écart de change Numéro du enregistrement "
            Case Else
                Return "Differenza cambio Registrazione Numero  "
        End Select
    End Function

End Module
