Partial Module ModuleTraduzioni

    ''' <summary>
    ''' Returns the warning that the temporary account must be loaded among the balance-sheet
    ''' accounts and then entered in Sitgen. Every branch assigns a literal and Case Else covers any
    ''' value the other cases miss, so the result is never Nothing. The same holds for every
    ''' function below.
    ''' </summary>
    Public Function S_WarnTransitorioPatr() As String
        'insert temporary in public administration account and memo the value in Sitgen Tables
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnTransitorioPatr = "Insert temporary  account  and memo the value in Sitgen Tables " ' "È necessario indicare il tipo di conto transitorio in anagrafica come fonti o impieghi."
            Case "ES"
                S_WarnTransitorioPatr = "Cargar la cuenta transitoria en el balance general, a continuación, colóquelo en Sitgen " ' "È necessario indicare il tipo di conto transitorio in anagrafica come fonti o impieghi."
            Case "PO"
                S_WarnTransitorioPatr = "Coloque a conta suspense no balanço, em seguida, colocá-lo em Sitgen " ' "È necessario indicare il tipo di conto transitorio in anagrafica come fonti o impieghi."
            Case "FR"
                S_WarnTransitorioPatr = "Chargez le compte d'attente dans le bilan, puis placez-le dans Sitgen " ' "È necessario indicare il tipo di conto transitorio in anagrafica come fonti o impieghi."
            Case Else
                S_WarnTransitorioPatr = "Caricare il conto transitorio nei conti patrimoniali, poi inserirlo nella Sitgen " ' "È necessario indicare il tipo di conto transitorio in anagrafica come fonti o impieghi."
        End Select
    End Function
    ''' <summary>
    ''' Hint for double-clicking to enter the closure. The trailing spaces differ in count between
    ''' languages, so the string length varies with the language chosen.
    ''' </summary>
    Public Function S_DblClickClosure() As String
        'doubleclick to enter closure trial balance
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
    ''' Hint for the Ctrl+L shortcut to view the related records. The key combination is written
    ''' into each branch separately, so changing the shortcut means editing all five.
    ''' </summary>
    Public Function S_InfoCtrlLWatchRec() As String
        'Premere ctrll to watch at the related records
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
                S_InfoCtrlLWatchRec = "<Ctrl> + L per visualizzare i movimenti  "
        End Select
    End Function
    ''' <summary>
    ''' Yes/no question asking whether all matching entries should be updated. Every branch is
    ''' phrased as a question, so the text fits a confirmation prompt.
    ''' </summary>
    Public Function S_Q_AggCeeTutti() As String
        'does all the accounting records have to be modified? 
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_Q_AggCeeTutti = "Should I modify all data within the same account? " '"Si desidera aggiornare tutti i campi vuoti delle registrazioni della stessa prima nota presenti in Cee_Coop?"
            Case "ES"
                S_Q_AggCeeTutti = "Debo modificar todos los datos dentro de la misma cuenta? " '"Si desidera aggiornare tutti i campi vuoti delle registrazioni della stessa prima nota presenti in Cee_Coop?"
            Case "PO"
                S_Q_AggCeeTutti = "Devo modificar todos os dados na mesma conta? " '"Si desidera aggiornare tutti i campi vuoti delle registrazioni della stessa prima nota presenti in Cee_Coop?"
            Case "FR"
                S_Q_AggCeeTutti = "Dois-je modifier toutes les données dans le même compte? " '"Si desidera aggiornare tutti i campi vuoti delle registrazioni della stessa prima nota presenti in Cee_Coop?"
            Case Else
                S_Q_AggCeeTutti = "Aggiorno tutti i conti uguali? " '"Si desidera aggiornare tutti i campi vuoti delle registrazioni della stessa prima nota presenti in Cee_Coop?"
        End Select


    End Function
    ''' <summary>
    ''' Prefix of a length-limit message. It ends with spaces and no number, so a limit appended
    ''' after it stays separated. For example, in English S_InfoLenLedger() &amp; 4 &amp;
    ''' S_ShCaratteri() gives "Ledger may not exceed   4   digits    ".
    ''' </summary>
    Public Function S_InfoLenLedger() As String
        'Info are too long for the current number of char. Misure is 
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_InfoLenLedger = "Ledger may not exceed   " '"Le informazioni sono troppo lunghe 
            Case "ES"
                S_InfoLenLedger = "Ledger no podrá exceder " '"Le informazioni sono troppo lunghe 
            Case "PO"
                S_InfoLenLedger = "Ledger não pode exceder " '"Le informazioni sono troppo lunghe 
            Case "FR"
                S_InfoLenLedger = "Ledger ne peut pas dépasser " '"Le informazioni sono troppo lunghe 
            Case Else
                S_InfoLenLedger = "Il mastro deve essere lungo max  " '"Le informazioni sono troppo lunghe 
        End Select
    End Function
    ''' <summary>
    ''' Same shape as S_InfoLenLedger, for the account level. It ends with spaces and no number, so
    ''' the limit goes after it.
    ''' </summary>
    Public Function S_InfoLenAccount() As String
        'Info are too long for the current number of char. Misure is 
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_InfoLenAccount = "Account may not exceed   " '"Le informazioni sono troppo lunghe 
            Case "ES"
                S_InfoLenAccount = "Cuenta no podrá exceder " '"Le informazioni sono troppo lunghe 
            Case "PO"
                S_InfoLenAccount = "Conta não pode exceder " '"Le informazioni sono troppo lunghe 
            Case "FR"
                S_InfoLenAccount = "Compte ne peut excéder " '"Le informazioni sono troppo lunghe 
            Case Else
                S_InfoLenAccount = "Il conto deve essere lungo  " '"Le informazioni sono troppo lunghe 
        End Select
    End Function
    ''' <summary>
    ''' Same shape as S_InfoLenLedger, for the subaccount level. It ends with spaces and no number,
    ''' so the limit goes after it.
    ''' </summary>
    Public Function S_InfoLenSubAccount() As String
        'Info are too long for the current number of char. Misure is 
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_InfoLenSubAccount = "Sub-Account may not exceed   " '"Le informazioni sono troppo lunghe 
            Case "ES"
                S_InfoLenSubAccount = "Sub-Cuenta no podrá exceder " '"Le informazioni sono troppo lunghe 
            Case "PO"
                S_InfoLenSubAccount = "Sub-Conta não pode exceder " '"Le informazioni sono troppo lunghe 
            Case "FR"
                S_InfoLenSubAccount = "Sur-Compte ne peut excéder " '"Le informazioni sono troppo lunghe 
            Case Else
                S_InfoLenSubAccount = "Il sottoconto deve essere lungo  " '"Le informazioni sono troppo lunghe 
        End Select
    End Function
    ''' <summary>
    ''' Suffix for the length-limit messages. Its leading spaces keep it apart from a number placed
    ''' before it. Only English uses a plural; ES, PO and FR give the singular form for any count.
    ''' </summary>
    Public Function S_ShCaratteri() As String
        'Account digits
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
    ''' Refusal to delete a record already checked in the accounts. Every branch puts vbCrLf between
    ''' the reason and the refusal, so the message always shows on two lines.
    ''' </summary>
    Public Function S_WarnRcdSpuntatoNoDel() As String
        'record is checked thus it can not be deleted
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WarnRcdSpuntatoNoDel = "Record is checked in bookkepping  " & vbCrLf & "Deletion is forbidden !!! " ' "Non è possibile cancellare un campo già contabilizzato! Provvedere a rimuovere la spunta in prima nota "
            Case "ES"
                S_WarnRcdSpuntatoNoDel = "Registro se comprueba en bookkepping  " & vbCrLf & " Supresión está prohibido !!!" ' "Non è possibile cancellare un campo già contabilizzato! Provvedere a rimuovere la spunta in prima nota "
            Case "PO"
                S_WarnRcdSpuntatoNoDel = "Registro é verificada em bookkepping  " & vbCrLf & " Exclusão é proibido !!! " ' "Non è possibile cancellare un campo già contabilizzato! Provvedere a rimuovere la spunta in prima nota "
            Case "FR"
                S_WarnRcdSpuntatoNoDel = "Enregistrez est cochée dans bookkepping  " & vbCrLf & " La suppression est interdit !!! " ' "Non è possibile cancellare un campo già contabilizzato! Provvedere a rimuovere la spunta in prima nota "
            Case Else
                S_WarnRcdSpuntatoNoDel = "Registrazione già controllata in contabilità " & vbCrLf & "Non è possibile cancellarla!! " ' "Non è possibile cancellare un campo già contabilizzato! Provvedere a rimuovere la spunta in prima nota "
        End Select
    End Function
    ''' <summary>
    ''' Prefix announcing that a file will be created. It ends with spaces and no file name, so a
    ''' name appended after it stays separated.
    ''' </summary>
    Public Function S_InfoCreoIlFile() As String
        'i am going to create the file
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_InfoCreoIlFile = "I am going to create file    " ' "Creo il file "
            Case "ES"
                S_InfoCreoIlFile = "Voy a crear el archivo  " ' "Creo il file "
            Case "PO"
                S_InfoCreoIlFile = "Eu estou indo para criar arquivo  " ' "Creo il file "
            Case "FR"
                S_InfoCreoIlFile = "Je vais créer un fichier  " ' "Creo il file "
            Case Else
                S_InfoCreoIlFile = "Verrà creato il file   " ' "Creo il file "
        End Select
    End Function
    ''' <summary>
    ''' Warning that the data being entered already exists.
    ''' </summary>
    Public Function S_DoubledData() As String
        'is a record already in the database
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_DoubledData = "Doubled info !!!  " '"Il dato esiste già !!! "
            Case "ES"
                S_DoubledData = "Info duplicado !!!  " '"Il dato esiste già !!! "
            Case "PO"
                S_DoubledData = "Informação dobrou !!!  " '"Il dato esiste già !!! "
            Case "FR"
                S_DoubledData = "Renseignements doublé !!!  " '"Il dato esiste già !!! "
            Case Else
                S_DoubledData = "Il dato esiste già !!!  " '"Il dato esiste già !!! "
        End Select
    End Function
    ''' <summary>
    ''' Label placed before a record number. It ends with spaces so an appended number reads apart
    ''' from it.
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
    ''' Warning that the account for charges paid to the partner is missing. Only the Italian branch
    ''' also says the charges cannot be recorded; the other languages report the missing account
    ''' alone.
    ''' </summary>
    Public Function S_WarnMancaOneriPartner() As String
        'is necessary to load  a account towards  those which will be paid amounts to the partner.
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
    ''' Every branch returns the same English text, so the language setting has no effect on this
    ''' message.
    ''' </summary>
    Public Function S_WIP() As String
        'Work in progress
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WIP = "Work in progress " '"Work in progress "
            Case "ES"
                S_WIP = "Work in progress " '"Work in progress "
            Case "PO"
                S_WIP = "Work in progress " '"Work in progress "
            Case "FR"
                S_WIP = "Work in progress " '"Work in progress "
            Case Else
                S_WIP = "Work in progress " '"Work in progress "
        End Select
    End Function
    ''' <summary>
    ''' General refusal of a deletion, with no reason given in any language.
    ''' </summary>
    Public Function S_WarnNoDelAllowd() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WarnNoDelAllowd = "Deletion is not allowed!!! " '"La cancellazione in questo caso non è permessa! "
            Case "ES"
                S_WarnNoDelAllowd = "Supresión no está permitido !!! " '"La cancellazione in questo caso non è permessa! "
            Case "PO"
                S_WarnNoDelAllowd = "Eliminação não é permitido !!! " '"La cancellazione in questo caso non è permessa! "
            Case "FR"
                S_WarnNoDelAllowd = "La suppression est pas permis !!! " '"La cancellazione in questo caso non è permessa! "
            Case Else
                S_WarnNoDelAllowd = "Non e' possibile cancellare!!!! " '"La cancellazione in questo caso non è permessa! "
        End Select
    End Function
    ''' <summary>
    ''' Refusal to run a procedure in the main office. Only the EN and Italian texts name the main
    ''' office; ES, PO and FR say only that it is not allowed.
    ''' </summary>
    Public Function S_WarnNoSedePrincipale() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WarnNoSedePrincipale = "Is not allowed in the HQ Database!!! " '"Non è possibile usare questa procedura nella sede principale! "
            Case "ES"
                S_WarnNoSedePrincipale = "No está permitido !!! " '"Non è possibile usare questa procedura nella sede principale! "
            Case "PO"
                S_WarnNoSedePrincipale = "Não é permitido !!! " '"Non è possibile usare questa procedura nella sede principale! "
            Case "FR"
                S_WarnNoSedePrincipale = "No est pas permis !!! " '"Non è possibile usare questa procedura nella sede principale! "
            Case Else
                S_WarnNoSedePrincipale = "Non e' possibile usare la procedura nella sede principale!!!! " '"Non è possibile usare questa procedura nella sede principale! "
        End Select
    End Function
    ''' <summary>
    ''' States the rule that a nick name may not begin with a digit. This function only returns the
    ''' text and checks nothing itself.
    ''' </summary>
    Public Function S_WarnNickNameStart() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WarnNickNameStart = "Nick Name may not start with numeric digits " '"Nick non può iniziare con un campo numerico "
            Case "ES"
                S_WarnNickNameStart = "Nick Name no se inicie con los dígitos numéricos " '"Nick non può iniziare con un campo numerico "
            Case "PO"
                S_WarnNickNameStart = "Nick nome não pode começar com dígitos numéricos " '"Nick non può iniziare con un campo numerico "
            Case "FR"
                S_WarnNickNameStart = "Nick Nom peut ne pas démarrer avec des chiffres numériques " '"Nick non può iniziare con un campo numerico "
            Case Else
                S_WarnNickNameStart = "La sigla non può iniziare con un campo numerico " '"Nick non può iniziare con un campo numerico "
        End Select
    End Function
    ''' <summary>
    ''' Text shown about the name or contact selection. Its wording differs between the Italian
    ''' branch and the other languages.
    ''' </summary>
    Public Function S_SelName() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_SelName = "Select Name "
            Case "ES"
                S_SelName = "Seleccione el nombre "
            Case "PO"
                S_SelName = "Escolha um nome "
            Case "FR"
                S_SelName = "Sélectionnez le nom "
            Case Else
                S_SelName = "Contatto non selezionato "
        End Select
    End Function
    ''' <summary>
    ''' Hint for the Ctrl+B shortcut that changes the list order. The key combination is repeated in
    ''' all five branches.
    ''' </summary>
    Public Function S_InfoCtrlB_ListByDigit() As String
        'In Prima nota press <ctrl> + b to list by account digit
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_InfoCtrlB_ListByDigit = "<Ctrl> + B list by Digits "
            Case "ES"
                S_InfoCtrlB_ListByDigit = "<Ctrl> + B lista por  Digits "
            Case "PO"
                S_InfoCtrlB_ListByDigit = "<Ctrl> + B lista por Digits "
            Case "FR"
                S_InfoCtrlB_ListByDigit = "<Ctrl> + B liste par Digits "
            Case Else
                S_InfoCtrlB_ListByDigit = "<Ctrl> + B ordina con Budget Item   "
        End Select
    End Function
    ''' <summary>
    ''' Hint for the Ctrl+R shortcut that lists by name or account description. The key combination
    ''' is repeated in all five branches.
    ''' </summary>
    Public Function S_InfoCtrlR_ListByName() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_InfoCtrlR_ListByName = "<Ctrl> + R list by Name "
            Case "ES"
                S_InfoCtrlR_ListByName = "<Ctrl> + R lista por nombre "
            Case "PO"
                S_InfoCtrlR_ListByName = "<Ctrl> + R lista por nome "
            Case "FR"
                S_InfoCtrlR_ListByName = "<Ctrl> + R liste par nom "
            Case Else
                S_InfoCtrlR_ListByName = "<Ctrl> + R ordina con descrizione Conto   "
        End Select
    End Function
    ''' <summary>
    ''' Confirmation that a mail was sent. This function holds only the text and does not itself
    ''' send anything.
    ''' </summary>
    Public Function S_InfoMailSent() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_InfoMailSent = "Mail has been sent " ' "Mail inviata! "
            Case "ES"
                S_InfoMailSent = "Mensaje ha sido enviado " ' "Mail inviata! "
            Case "PO"
                S_InfoMailSent = "Mail foi enviado " ' "Mail inviata! "
            Case "FR"
                S_InfoMailSent = "Mail a été envoyé " ' "Mail inviata! "
            Case Else
                S_InfoMailSent = "Mail inviata! "
        End Select
    End Function
    ''' <summary>
    ''' Warning that the country was not filled in because the town was not selected properly. Only
    ''' the Italian branch splits the text with vbCrLf. The other languages stay on one line, so the
    ''' height of a message box showing it depends on the language.
    ''' </summary>
    Public Function S_WarnStatoVuoto() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WarnStatoVuoto = "Town was not properly selected, that's the why Country is not loaded "
            Case "ES"
                S_WarnStatoVuoto = "Ciudad no fue seleccionado correctamente, esa es la razón por País no se carga "
            Case "PO"
                S_WarnStatoVuoto = "Cidade não foi devidamente selecionado, que é o porquê País não está carregado "
            Case "FR"
                S_WarnStatoVuoto = "Ville n'a pas été correctement sélectionné, qui est la raison pour laquelle Pays est pas chargé "
            Case Else
                S_WarnStatoVuoto = "La Città non è stata selezionata in modo corretto,  " & vbCrLf & "quindi non è stato inserito lo Stato " ' "La Città non è stata selezionata in modo corretto, quindi non è stato inserito lo Stato "
        End Select
    End Function
    ''' <summary>
    ''' Prefix announcing a download. It ends with spaces and nothing after them, so the period or
    ''' file named next stays separated.
    ''' </summary>
    Public Function S_InfoScaricoMese() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_InfoScaricoMese = "I will download  the period   " ' "Scarico il mese di "
            Case "ES"
                S_InfoScaricoMese = "Voy a descargar el periodo  " ' "Scarico il mese di "
            Case "PO"
                S_InfoScaricoMese = "Vou fazer o download do período  " ' "Scarico il mese di "
            Case "FR"
                S_InfoScaricoMese = "Je vais télécharger la période  " ' "Scarico il mese di "
            Case Else
                S_InfoScaricoMese = "Scarico il file di  " ' "Scarico il mese di "
        End Select
    End Function
    ''' <summary>
    ''' Notice that the whole table is being reloaded.
    ''' </summary>
    Public Function S_InfoCaricoTabellaCompl() As String
        '"Ricarico la tabella completa!!!!! "
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_InfoCaricoTabellaCompl = "Reloading the full table !!!!! " '"Ricarico la tabella completa!!!!! "
            Case "ES"
                S_InfoCaricoTabellaCompl = "Recarga de la mesa llena !!!!! " '"Ricarico la tabella completa!!!!! "
            Case "PO"
                S_InfoCaricoTabellaCompl = "Recarregar a tabela completa !!!!! " '"Ricarico la tabella completa!!!!! "
            Case "FR"
                S_InfoCaricoTabellaCompl = "Rechargement le tableau complet !!!!! " '"Ricarico la tabella completa!!!!! "
            Case Else
                S_InfoCaricoTabellaCompl = "Ricarico la tabella completa!!!!! " '"Ricarico la tabella completa!!!!! "
        End Select
    End Function
    ''' <summary>
    ''' Warning that a percentage is wrong. The text gives neither the value nor the allowed range.
    ''' </summary>
    Public Function S_WarnWrongPercent() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WarnWrongPercent = "Wrong percentage " ' "Percentuale errata "
            Case "ES"
                S_WarnWrongPercent = "Porcentaje incorrecto " ' "Percentuale errata "
            Case "PO"
                S_WarnWrongPercent = "Percentual errado " ' "Percentuale errata "
            Case "FR"
                S_WarnWrongPercent = "Pourcentage erronées " ' "Percentuale errata "
            Case Else
                S_WarnWrongPercent = "Percentuali errate " ' "Percentuale errata "
        End Select
    End Function


    ''' <summary>
    ''' Refusal to use a form with the currency chosen. The text does not name the currency.
    ''' </summary>
    Public Function S_WarnFormNonCValuta() As String
        '"La maschera è stata aperta in un valuta non idonea!!! "
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WarnFormNonCValuta = "This form may not be used with the currency you have chosen! " '"La maschera non può essere aperta perché la valuta scelta non è accettabile!!! "
            Case "ES"
                S_WarnFormNonCValuta = "Este formulario no puede ser utilizado con la moneda que ha elegido! " '"La maschera non può essere aperta perché la valuta scelta non è accettabile!!! "
            Case "PO"
                S_WarnFormNonCValuta = "Esta forma não podem ser utilizados com a moeda que você escolheu! " '"La maschera non può essere aperta perché la valuta scelta non è accettabile!!! "
            Case "FR"
                S_WarnFormNonCValuta = "Ce formulaire ne peut pas être utilisé avec la monnaie que vous avez choisi! " '"La maschera non può essere aperta perché la valuta scelta non è accettabile!!! "
            Case Else
                S_WarnFormNonCValuta = "La maschera non può essere aperta perché la valuta scelta non è accettabile!!! " '"La maschera non può essere aperta perché la valuta scelta non è accettabile!!! "
        End Select
    End Function
    ''' <summary>
    ''' Warning that budget lines or contra accounts must be corrected after the project has been
    ''' changed.
    ''' </summary>
    Public Function S_WarnCambiaBLinesPerProg() As String
        '"The Program you chosen needs you to modify Budget Lines "
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WarnCambiaBLinesPerProg = "Please modify Budget Lines, because you changed project " ' "The Program you chosen needs you to modify Budget Lines "
            Case "ES"
                S_WarnCambiaBLinesPerProg = "Modifique las Líneas Presupuestarias, porque ha cambiado de proyecto " ' "The Program you chosen needs you to modify Budget Lines "
            Case "PO"
                S_WarnCambiaBLinesPerProg = "Modifique Budget Lines, porque você mudou projecto " ' "The Program you chosen needs you to modify Budget Lines "
            Case "FR"
                S_WarnCambiaBLinesPerProg = "Modifier les lignes budgétaires, Parce que vous avez changé projet " ' "The Program you chosen needs you to modify Budget Lines "
            Case Else
                S_WarnCambiaBLinesPerProg = "Correggere i conti delle contropartite, perchè è stato cambiato il progetto " ' "The Program you chosen needs you to modify Budget Lines "
        End Select


    End Function
    ''' <summary>
    ''' Warning that the rounding account has not been loaded.
    ''' </summary>
    Public Function S_WarnMancaArr() As String

        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WarnMancaArr = "It is not loaded the bill Rounding !! " '"Non è stato caricato il conto Arrotondamenti!! "
            Case "ES"
                S_WarnMancaArr = "No se carga la cuenta de redondeo !! " '"Non è stato caricato il conto Arrotondamenti!! "
            Case "PO"
                S_WarnMancaArr = "Não é carregado a conta de arredondamento !! " '"Non è stato caricato il conto Arrotondamenti!! "
            Case "FR"
                S_WarnMancaArr = "Est pas chargé  compte de loi Arrondi !! " '"Non è stato caricato il conto Arrotondamenti!! "
            Case Else
                S_WarnMancaArr = "Non è stato caricato il conto Arrotondamenti!! " '"Non è stato caricato il conto Arrotondamenti!! "
        End Select
    End Function
    ''' <summary>
    ''' Warning that the total reported exceeds the total spent. This function holds only the text,
    ''' not the comparison.
    ''' </summary>
    Public Function S_WarnErrReportSpent() As String

        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WarnErrReportSpent = "Incorrect amounts, the total reported to Donor is greater than  spent !!!! " '"Importi Errati! Il totale rendicontato è maggiore dello speso"
            Case "ES"
                S_WarnErrReportSpent = "Cantidades incorrectas, el total reportado que los donantes es mayor que pasado !!!! " '"Importi Errati! Il totale rendicontato è maggiore dello speso"
            Case "PO"
                S_WarnErrReportSpent = "Valores incorretos, o total relatado para doadores é maior do que gastou !!!! " '"Importi Errati! Il totale rendicontato è maggiore dello speso"
            Case "FR"
                S_WarnErrReportSpent = "Montants incorrects, le total déclaré pour les donateurs est supérieure passé !!!! " '"Importi Errati! Il totale rendicontato è maggiore dello speso"
            Case Else
                S_WarnErrReportSpent = "Importi Errati, il totale rendicontato è maggiore dello speso!!!! " '"Importi Errati! Il totale rendicontato è maggiore dello speso"
        End Select
    End Function
    ''' <summary>
    ''' Warning that the subaccount and the budget line are not compatible.
    ''' </summary>
    Public Function S_WarnNonCompatibile() As String
        '"Sottoconto/riga Budget non compatibili!!!! "
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WarnNonCompatibile = "Budget Line and Subaccount are not compatible!!! " '"Sottoconto/riga Budget non non è conforme"
            Case "ES"
                S_WarnNonCompatibile = "Línea presupuestaria y Subcuenta no son compatibles !!! " '"Sottoconto/riga Budget non non è conforme"
            Case "PO"
                S_WarnNonCompatibile = "Linha de Orçamento e subconta não são compatíveis !!! " '"Sottoconto/riga Budget non non è conforme"
            Case "FR"
                S_WarnNonCompatibile = "Ligne budgétaire et Subaccount ne sont pas compatibles !!! " '"Sottoconto/riga Budget non non è conforme"
            Case Else
                S_WarnNonCompatibile = "Il Sottoconto non è compatibile con il Budget Item!!!! " '"Sottoconto/riga Budget non non è conforme"
        End Select
    End Function
    ''' <summary>
    ''' Warning that an account and its contra account must differ. The check is not made here; this
    ''' function returns the text alone.
    ''' </summary>
    Public Function S_WarnAccContraAcc() As String
        '"Conto e Contropartita devono essere differenti! 
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_WarnAccContraAcc = "Account and Contra Account should be different! " ' "Conto e Contropartita devono essere differenti!"
            Case "ES"
                S_WarnAccContraAcc = "Cuenta y Cuenta Contra deben ser diferentes! " ' "Conto e Contropartita devono essere differenti!"
            Case "PO"
                S_WarnAccContraAcc = "Conta e Contra Conta deve ser diferente! " ' "Conto e Contropartita devono essere differenti!"
            Case "FR"
                S_WarnAccContraAcc = "Compte et compte Contra doivent être différents! " ' "Conto e Contropartita devono essere differenti!"
            Case Else
                S_WarnAccContraAcc = "Partita e C-Partita devono essere differenti! " ' "Il conto e la contropartita devono essere differenti!"
        End Select
    End Function

End Module
