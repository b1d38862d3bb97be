' Supplies the user-facing warning, information and question texts in the client's language. Each
' function reads the shared Id_LinguaClient value and compares it with the codes EN, ES, PO and
' FR, returning the matching literal; any other value falls through to the Italian text in Case
' Else. The functions take no arguments and keep no state of their own, so they can be called in
' any order, and the language shown depends only on Id_LinguaClient at the moment of the call.
' Most texts end in one or more spaces, so anything a caller appends stays separated, and a few
' split over two lines with vbCrLf.
Partial Module ModuleTraduzioni

    ''' <summary>
    ''' Returns the warning that a deletion is refused. Each function in this module has its own
    ''' Select on the language code, so adding a language means adding a Case to each of them; any
    ''' function left without the new Case keeps answering in Italian.
    ''' </summary>
    Public Function S_WarnNoDelAllowd() As String
        'Return error messages
        On Error Resume Next
        ' Id_LinguaClient is evaluated again on every call, so a change of language at run time
        ' affects the very next message without any reset here.
        Select Case Id_LinguaClient
            Case "EN"
                Return "Deletion is not allowed!!! "
            Case "ES"
                Return "Supresión no está permitido !!! "
            Case "PO"
                Return "Eliminação não é permitido !!! "
            Case "FR"
                Return "La suppression est pas permis !!! "
            ' Case Else catches every code other than the four listed, so Italian is also the
            ' answer for any code not recognised here.
            Case Else
                Return "Non e' possibile cancellare!!!! "

        End Select
    End Function

    ''' <summary>
    ''' Warning that a procedure cannot be run at the main site. Only the English and Italian texts
    ''' mention that site; the Spanish, Portuguese and French texts only say the action is not
    ''' permitted.
    ''' </summary>
    Public Function S_WarnNoSedePrincipale() As String
        'Return error messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Is not allowed in the HQ Database!!! "
            Case "ES"
                Return "No está permitido !!! "
            Case "PO"
                Return "Não é permitido !!! "
            Case "FR"
                Return "No est pas permis !!! "
            Case Else
                Return "Non e' possibile usare la procedura nella sede principale!!!! "

        End Select
    End Function

    ''' <summary>
    ''' Text for a nickname whose first character is a digit. No check of the nickname happens in
    ''' this function; it only returns the message.
    ''' </summary>
    Public Function S_WarnNickNameStart() As String
        'Return error messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Nick Name may not start with numeric digits "
            Case "ES"
                Return "Nick Name no se inicie con los dígitos numéricos "
            Case "PO"
                Return "Nick nome não pode começar com dígitos numéricos "
            Case "FR"
                Return "Nick Nom peut ne pas démarrer avec des chiffres numériques "
            Case Else
                Return "La sigla non può iniziare con un campo numerico "

        End Select
    End Function

    ''' <summary>
    ''' Returned when no name has been chosen. The four foreign texts ask the user to select a name,
    ''' while the Italian default states that no contact was selected.
    ''' </summary>
    Public Function S_SelName() As String
        'Return error messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Select Name "
            Case "ES"
                Return "Seleccione el nombre "
            Case "PO"
                Return "Escolha um nome "
            Case "FR"
                Return "Sélectionnez le nom "
            Case Else
                Return "Contatto non selezionato "

        End Select
    End Function

    ''' <summary>
    ''' Hint text for the Ctrl+B shortcut; no key handling happens here. The foreign texts speak of
    ''' listing by digits, while the Italian default speaks of sorting by Budget Item.
    ''' </summary>
    Public Function S_InfoCtrlB_ListByDigit() As String
        'Return error messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + B list by Digits "
            Case "ES"
                Return "<Ctrl> + B lista por  Digits "
            Case "PO"
                Return "<Ctrl> + B lista por Digits "
            Case "FR"
                Return "<Ctrl> + B liste par Digits "
            Case Else
                Return "<Ctrl> + B ordina con Budget Item   "

        End Select
    End Function

    ''' <summary>
    ''' Hint for Ctrl+R, the counterpart of the Ctrl+B text above. The foreign texts speak of
    ''' listing by name, while the Italian default speaks of sorting by account description.
    ''' </summary>
    Public Function S_InfoCtrlR_ListByName() As String
        'Return error messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + R list by Name "
            Case "ES"
                Return "<Ctrl> + R lista por nombre "
            Case "PO"
                Return "<Ctrl> + R lista por nome "
            Case "FR"
                Return "<Ctrl> + R liste par nom "
            Case Else
                Return "<Ctrl> + R ordina con descrizione Conto   "

        End Select
    End Function

    ''' <summary>
    ''' Confirmation that a mail has gone out. It returns a fixed literal and sends nothing itself,
    ''' so it gives no indication of whether a send succeeded.
    ''' </summary>
    Public Function S_InfoMailSent() As String
        'Return error messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Mail has been sent "
            Case "ES"
                Return "Mensaje ha sido enviado "
            Case "PO"
                Return "Mail foi enviado "
            Case "FR"
                Return "Mail a été envoyé "
            Case Else
                Return "Mail inviata! "

        End Select
    End Function

    ''' <summary>
    ''' Explains that the country is empty because the town was not selected properly.
    ''' </summary>
    Public Function S_WarnStatoVuoto() As String
        'Return error messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Town was not properly selected, that's the why Country is not loaded "
            Case "ES"
                Return "Ciudad no fue seleccionado correctamente, esa es la razón por País no se carga "
            Case "PO"
                Return "Cidade não foi devidamente selecionado, que é o porquê País não está carregado "
            Case "FR"
                Return "Ville n'a pas été correctement sélectionné, qui est la raison pour laquelle Pays est pas chargé "
            Case Else
                ' Only the Italian default breaks the text over two lines with vbCrLf; the other
                ' four languages return a single line.
                Return "La Città non è stata selezionata in modo corretto,  " & vbCrLf & "quindi non è stato inserito lo Stato "

        End Select
    End Function

    ''' <summary>
    ''' Opening part of a download notice. Every variant ends in spaces and none contains the period
    ''' itself, so, for example, "Scarico il file di  " followed by a period name reads as one
    ''' sentence with the separating space already in place.
    ''' </summary>
    Public Function S_InfoScaricoMese() As String
        'Return info messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "I will download  the period   "
            Case "ES"
                Return "Voy a descargar el periodo  "
            Case "PO"
                Return "Vou fazer o download do período  "
            Case "FR"
                Return "Je vais télécharger la période  "
            Case Else
                Return "Scarico il file di  "

        End Select
    End Function

    ''' <summary>
    ''' Notice that the whole table is being reloaded. Only text is returned; no reload is started
    ''' here.
    ''' </summary>
    Public Function S_InfoCaricoTabellaCompl() As String
        'Return info messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Reloading the full table !!!!! "
            Case "ES"
                Return "Recarga de la mesa llena !!!!! "
            Case "PO"
                Return "Recarregar a tabela completa !!!!! "
            Case "FR"
                Return "Rechargement le tableau complet !!!!! "
            Case Else
                Return "Ricarico la tabella completa!!!!! "

        End Select
    End Function

    ''' <summary>
    ''' Warning for an invalid percentage. The text carries no value, so the offending percentage
    ''' appears only if the caller adds it.
    ''' </summary>
    Public Function S_WarnWrongPercent() As String
        'Return info messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Wrong percentage "
            Case "ES"
                Return "Porcentaje incorrecto "
            Case "PO"
                Return "Percentual errado "
            Case "FR"
                Return "Pourcentage erronées "
            Case Else
                Return "Percentuali errate "

        End Select
    End Function

    ''' <summary>
    ''' Tells the user that the form cannot be used with the chosen currency. The Italian default
    ''' goes further and says the form cannot be opened.
    ''' </summary>
    Public Function S_WarnFormNonCValuta() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "This form may not be used with the currency you have chosen! "
            Case "ES"
                Return "Este formulario no puede ser utilizado con la moneda que ha elegido! "
            Case "PO"
                Return "Esta forma não podem ser utilizados com a moeda que você escolheu! "
            Case "FR"
                Return "Ce formulaire ne peut pas être utilisé avec la monnaie que vous avez choisi! "
            Case Else
                Return "La maschera non può essere aperta perché la Valuta scelta non è accettabile!!! "

        End Select
    End Function

    ''' <summary>
    ''' Asks the user to correct budget lines after the project was changed. The Italian default
    ''' refers to the accounts of the counter-entries instead.
    ''' </summary>
    Public Function S_WarnCambiaBLinesPerProg() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Please modify Budget Lines, because you changed project "
            Case "ES"
                Return "Modifique las Líneas Presupuestarias, porque ha cambiado de proyecto "
            Case "PO"
                Return "Modifique Budget Lines, porque você mudou projecto "
            Case "FR"
                Return "Modifier les lignes budgétaires, Parce que vous avez changé projet "
            Case Else
                Return "Correggere i conti delle contropartite, perchè è stato cambiato il progetto "

        End Select
    End Function


    ''' <summary>
    ''' Warning that the rounding account has not been loaded.
    ''' </summary>
    Public Function S_WarnMancaArr() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "It is not loaded the bill Rounding !! "
            Case "ES"
                Return "No se carga la cuenta de redondeo !! "
            Case "PO"
                Return "Não é carregado a conta de arredondamento !! "
            Case "FR"
                Return "Est pas chargé  compte de loi Arrondi !! "
            Case Else
                Return "Non è stato caricato il conto Arrotondamenti!! "

        End Select
    End Function

    ''' <summary>
    ''' Warning that the total reported exceeds the amount spent. The comparison itself is not made
    ''' here; the function only returns the text.
    ''' </summary>
    Public Function S_WarnErrReportSpent() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Incorrect amounts, the total reported to Donor is greater than  spent !!!! "
            Case "ES"
                Return "Cantidades incorrectas, el total reportado que los donantes es mayor que pasado !!!! "
            Case "PO"
                Return "Valores incorretos, o total relatado para doadores é maior do que gastou !!!! "
            Case "FR"
                Return "Montants incorrects, le total déclaré pour les donateurs est supérieure passé !!!! "
            Case Else
                Return "Importi Errati, il Totale rendicontato è maggiore dello speso!!!! "

        End Select
    End Function

    ''' <summary>
    ''' Warning that a budget line and a subaccount do not match. The Italian default names the
    ''' subaccount first and the Budget Item second.
    ''' </summary>
    Public Function S_WarnNonCompatibile() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Budget Line and Subaccount are not compatible!!! "
            Case "ES"
                Return "Línea presupuestaria y Subcuenta no son compatibles !!! "
            Case "PO"
                Return "Linha de Orçamento e subconta não são compatíveis !!! "
            Case "FR"
                Return "Ligne budgétaire et Subaccount ne sont pas compatibles !!! "
            Case Else
                Return "Il Sottoconto non è compatibile con il Budget Item!!!! "

        End Select
    End Function

    ''' <summary>
    ''' Reminds the user that the account and the contra account must be different.
    ''' </summary>
    Public Function S_WarnAccContraAcc() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Account and Contra Account should be different! "
            Case "ES"
                Return "Cuenta y Cuenta Contra deben ser diferentes! "
            Case "PO"
                Return "Conta e Contra Conta deve ser diferente! "
            Case "FR"
                Return "Compte et compte Contra doivent être différents! "
            Case Else
                Return "Partita e C-Partita devono essere differenti! "

        End Select
    End Function

    ''' <summary>
    ''' Question asking whether to print. Unlike most texts here, the English and Italian strings
    ''' end on the question mark with no trailing space, while the Spanish, Portuguese and French
    ''' ones keep one, so appended text touches the question mark only in the first two.
    ''' </summary>
    Public Function S_StampaCCP() As String
        'Return Question messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Ahould I Print ?"
            Case "ES"
                Return "¿Desea imprimir? "
            Case "PO"
                Return "Deseja imprimir? "
            Case "FR"
                Return "Voulez-vous imprimer? "
            Case Else
                Return "Vuoi stampare?"

        End Select
    End Function

    ''' <summary>
    ''' Warning that a single record accepts only one currency. The Italian default only asks for
    ''' the same currency, without mentioning the record.
    ''' </summary>
    Public Function S_WrongCurr() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Wrong Currency, in the same record you  may enter only the same currency!!! "
            Case "ES"
                Return "Incorrecto de divisas, en el mismo registro puede entrar sólo la misma moneda !!! "
            Case "PO"
                Return "Moeda errado, no mesmo registro que você pode inserir apenas a mesma moeda !!! "
            Case "FR"
                Return "Mauvais devise, dans le même enregistrement, vous pouvez entrer seulement la même monnaie !!! "
            Case Else
                Return "Occorre inserire la medesima Valuta! "

        End Select
    End Function

    ''' <summary>
    ''' Refuses this kind of record and points the user to the proper procedure.
    ''' </summary>
    Public Function S_WarnRegNonPermessaProcedura() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "This kind of record is not allowed!!! Follow the procedure..... "
            Case "ES"
                Return "Este tipo de registro no está permitido !!! Siga el procedimiento ..... "
            Case "PO"
                Return "Este tipo de registro não é permitido !!! Siga o procedimento ..... "
            Case "FR"
                Return "Ce genre de dossier est pas permis !!! Suivez la procédure ..... "
            Case Else
                Return "Questo tipo di registrazione non è ammessa, occorre seguire la procedura apposita!!! "

        End Select
    End Function
    ''' <summary>
    ''' Refuses an action because the data are protected.
    ''' </summary>
    Public Function S_WarnDatiProtetti() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "This action is not allowed. Data are protected!!! "
            Case "ES"
                Return "No se permite esta acción. Los datos están protegidos !!! "
            Case "PO"
                Return "Não é permitida esta acção. Os dados são protegidos !!! "
            Case "FR"
                Return "Cette action est pas autorisé. Les données sont protégées !!! "
            Case Else
                Return "Questa operazione non è consentita. I dati sono protetti!!!! "

        End Select
    End Function
    ''' <summary>
    ''' Warning that an exchange rate is missing. The name of the rate source is written into each
    ''' literal.
    ''' </summary>
    Public Function S_WarnRateMissing() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "InforEuro is missing!!! "
            Case "ES"
                Return "InforEuro falta !!! "
            Case "PO"
                Return "InforEuro está ausente !!! "
            Case "FR"
                Return "InforEuro manque !!! "
            Case Else
                Return "Manca il Tasso InforEuro "

        End Select
    End Function
    ''' <summary>
    ''' Warning for a code that is missing. The Italian default says the code does not exist.
    ''' </summary>
    Public Function S_WarnCodeMissing() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Code is missing!!! "
            Case "ES"
                Return "Falta el codigo!!! "
            Case "PO"
                Return "Código está faltando !!! "
            Case "FR"
                Return "Code manque !!! "
            Case Else
                Return "Il codice non esiste !!! "

        End Select
    End Function
    ''' <summary>
    ''' First of three column-selection prompts, together with those for rates and dates below. All
    ''' three share the same layout, so a language added to only one of them would leave the other
    ''' two still in Italian.
    ''' </summary>
    Public Function S_QSelColIso() As String
        'Return question messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Select Column for Iso-Currency "
            Case "ES"
                Return "Seleccione la columna de Iso-moneda "
            Case "PO"
                Return "Selecione coluna para Iso-moeda "
            Case "FR"
                Return "Sélectionnez colonne pour Iso-devise "
            Case Else
                Return "Seleziona la colonna dell'IsoValuta "

        End Select
    End Function
    ''' <summary>
    ''' Prompt asking which column holds the exchange rates.
    ''' </summary>
    Public Function S_QSelColRate() As String
        'Return question messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Select Column for Rates "
            Case "ES"
                Return "Seleccionar columna de Tipo de Cambio "
            Case "PO"
                Return "Selecionar coluna para as taxas de câmbio "
            Case "FR"
                Return "Sélectionner la colonne pour les taux de change "
            Case Else
                Return "Seleziona la colonna del Tasso di cambio "

        End Select
    End Function
    ''' <summary>
    ''' Prompt asking which column holds the dates. The Italian default has a double space before
    ''' the word for date.
    ''' </summary>
    Public Function S_QSelColDate() As String
        'Return question messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Select Column for dates "
            Case "ES"
                Return "Seleccione la columna de fechas "
            Case "PO"
                Return "Selecione Coluna para datas "
            Case "FR"
                Return "Sélectionnez la colonne des dates "
            Case Else
                Return "Seleziona la colonna della  data "

        End Select
    End Function
    ''' <summary>
    ''' Warning that only five rows per site may be used; every variant joins two lines with vbCrLf.
    ''' The Spanish, Portuguese and French variants also add a space before the break and one at the
    ''' start of the second line, while English and Italian do not.
    ''' </summary>
    Public Function S_Warn5Righe() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "You can use only the first 5 Rows for each Country or Head Quarter!!! " & vbCrLf _
                    & "Please delete the rows exceeding 5 "
            Case "ES"
                Return "Puede utilizar sólo las primeras 5 filas para cada país o Head Quarter !!! " & " " & vbCrLf _
                    & " Por favor, borrar las filas superior a 5  "
            Case "PO"
                Return "Você pode usar somente os primeiros 5 linhas para cada país ou Head Quarter !!! " & " " & vbCrLf _
                    & " Por favor, excluir as linhas superior a 5  "
            Case "FR"
                Return "Vous ne pouvez utiliser que les 5 premières lignes pour chaque pays ou Head Quarter !!! " & " " & vbCrLf _
                    & " S'il vous plaît supprimer les rangées supérieure à 5  "
            Case Else
                Return "Puoi caricare solo 5 Righe per ogni sede  " & vbCrLf & "Cancella le righe in eccesso!!!! "

        End Select
    End Function
    ''' <summary>
    ''' Asks which kind of export to make; the three choices appear only as words in the text, and
    ''' nothing here maps them to options. Line breaks follow the same pattern as the five-row
    ''' warning, except that English also adds the extra space before the break.
    ''' </summary>
    Public Function S_QScegliTipoExport() As String
        'Return question messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Select kind of data you would export! " & " " & vbCrLf _
                    & "Incomes, DS Only, DS excluded!!! "
            Case "ES"
                Return "Seleccione el tipo de datos que le exportar! " & " " & vbCrLf _
                     & " Ingresos, SAD Sólo, SAD excluidos !!! "
            Case "PO"
                Return "Escolha um tipo de dados que você iria exportar! " & " " & vbCrLf _
                     & " Rendas, SAD Só, SAD excluídos !!! "
            Case "FR"
                Return "Sélectionnez le type de données que vous souhaitez exporter! " & " " & vbCrLf _
                    & " revenus, DS Seulement, DS exclues !!! "
            Case Else
                Return "Scegli che tipo di esportazione vuoi fare! " & vbCrLf _
                    & "Incassi, Solo Sad, Escluso i SAD. "

        End Select
    End Function
    ''' <summary>
    ''' Prompt asking the user to choose a year.
    ''' </summary>
    Public Function S_ScegliAnno() As String
        'Return question messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Select Year "
            Case "ES"
                Return "Seleccionar año "
            Case "PO"
                Return "Escolha o ano "
            Case "FR"
                Return "Sélectionnez l'année "
            Case Else
                Return "Scegli l'anno "

        End Select
    End Function

    ''' <summary>
    ''' Returns the bare word for date, usable as a label. Only the English and Italian words carry
    ''' a trailing space, so text appended directly follows a space in those two and touches the
    ''' word in the other three.
    ''' </summary>
    Public Function S_ScegliData() As String
        'Return warn messages
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Date "
            Case "ES"
                Return "Fecha"
            Case "PO"
                Return "Data"
            Case "FR"
                Return "Date"
            Case Else
                Return "Data "

        End Select
    End Function

End Module
