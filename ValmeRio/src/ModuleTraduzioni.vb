' Supplies the program's user-facing prompts and messages in the client's language, and keeps a
' version number in a temporary database. Every S_ function switches on the shared Id_LinguaClient
' code: "EN", "ES", "PO" and "FR" pick English, Spanish, Portuguese and French text, and any other
' value falls back to Italian. S_Ask is the exception: it returns one of the five public string
' fields, so a caller first fills those fields with its own texts and then calls it to get the one
' for the current language. F_Version is separate from the messages. It opens the temporary store,
' makes sure a Version table has a row with id 1, and then either writes the given version there
' or reads the stored one back. It relies on the shared module-level objects cn_temp and rrcd1.
Partial Module ModuleTraduzioni
    ''' <summary>
    ''' Language code read by every function below. Only the exact values "EN", "ES", "PO" and "FR"
    ''' select a non-Italian text, so any other value, including one never assigned, yields Italian.
    ''' </summary>
    Public Id_LinguaClient As String
    ''' <summary>
    ''' The five per-language fields are read only by S_Ask in this module. A caller assigns them
    ''' before asking, and a field left unassigned makes S_Ask return Nothing for that language.
    ''' </summary>
    Public POR As String
    Public ENG As String
    Public ITA As String
    Public ESP As String
    Public FRA As String
    ''' <summary>
    ''' Returns the version number held in row id 1 of the Version table and can overwrite it. When
    ''' IsNt(Ver) is false, the passed value wins: it is written into the existing row, or used for
    ''' a new row, and then returned. Otherwise the stored value is read back. The built-in default
    ''' is kept only when the row is missing or its Version field passes IsNt.
    ''' </summary>
    Function F_Version(Optional ByRef Ver As Double = 0) As Double
        ' Default stored when no row exists yet. For example, a first call with no argument on an
        ' empty table inserts id 1 with Version 3 and returns 3.
        Dim Vers As Double = 3 ' <-------------_______Incrementare ____________________----<<<
        ' Seeding Vers with the caller's value here means the insert branch below stores Ver, not
        ' the default, whenever one was supplied.
        If Not IsNt(Ver) Then
            Vers = Ver
        End If
        ' From here on, any runtime error is skipped and execution continues with the next
        ' statement. A failure to open, create or update therefore does not stop the function, and
        ' it still returns whatever Vers holds at that point.
        On Error Resume Next
        ApriDbSede.Apri_SCTemp()
        ' The table is created on every call. If it already exists, the statement raises an error
        ' that On Error Resume Next steps past, so the row logic below runs the same way against a
        ' new table or an existing one.
        Dim sSql As String = "Create table Version (id int null, Version int not null default 1 )"
        cn_temp.Execute(sSql)
        With rrcd1
            ' Opened with a keyset cursor and pessimistic locking so that AddNew and the field
            ' edits can be written back with Update while the row is held.
            .Open("select * from Version where id = 1", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' EOF right after Open means there is no id 1 row yet, so one is inserted. It holds
            ' Vers, which is either the default or the caller's Ver.
            If .EOF Then
                .AddNew()
                .Fields("id").Value = 1
                .Fields("Version").Value = Vers
                .Update()
            Else
                ' The row exists. An explicit Ver overwrites it: for example, F_Version(4) on a
                ' row holding 3 stores 4 and returns 4, since Vers was already set to 4 above.
                If Not IsNt(Ver) Then
                    .Fields("Version").Value = Ver
                    .Update()
                Else
                    ' Read-only path: the stored number replaces the default only when IsNt is
                    ' false for it. Otherwise the function returns the built-in default without
                    ' writing it to the table.
                    If Not IsNt(.Fields("Version").Value) Then
                        Vers = .Fields("Version").Value
                    End If
                End If
            End If
            ' The recordset is closed first and then the connection. Both are shared objects, so
            ' each call leaves them closed for the next user.
            .Close()
        End With
        cn_temp.Close()
        Return Vers
    End Function

    ''' <summary>
    ''' Chooses among the caller-filled fields with the same language codes as the message
    ''' functions. If Id_LinguaClient is unmatched, ITA is returned, and Nothing comes back for any
    ''' field that was never set.
    ''' </summary>
    Public Function S_Ask() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ENG
            Case "ES"
                Return ESP
            Case "PO"
                Return POR
            Case "FR"
                Return FRA
            Case Else
                Return ITA
        End Select
    End Function
    ''' <summary>
    ''' Like each message function below, this returns a fixed literal picked by Id_LinguaClient,
    ''' with Italian as the fallback. The result is assigned to the function name, and that value is
    ''' returned when the function ends.
    ''' </summary>
    Public Function S_AskFinanceToo() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                ' The English text ends with a space, and the French and Italian ones end with the
                ' question mark. Text appended by a caller therefore spaces differently depending
                ' on the language.
                S_AskFinanceToo = "Do you want your financial tabs too? "
            Case "ES"
                S_AskFinanceToo = "Quieres que tus pestañas financieros también?"
            Case "PO"
                S_AskFinanceToo = "Você quer que seus guias financeiros também?"
            Case "FR"
                S_AskFinanceToo = "Voulez-vous vos onglets financiers trop?"
            Case Else
                S_AskFinanceToo = "Vuoi anche i movimenti finanziari ?"
        End Select
    End Function
    ''' <summary>
    ''' Question asking whether a balance should be computed. All five variants end in a question
    ''' mark, so the text can stand alone as a yes/no prompt.
    ''' </summary>
    Public Function S_AskBalances() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskBalances = "Would you like compute the balance ?"
            Case "ES"
                S_AskBalances = "Quieres calcular el saldo ?"
            Case "PO"
                S_AskBalances = "Você gostaria de computar saldo ?"
            Case "FR"
                S_AskBalances = "Souhaitez-vous calculer les soldes?"
            Case Else
                S_AskBalances = "Vuoi calcolare il saldo ?"
        End Select
    End Function
    ''' <summary>
    ''' Companion question to the balance prompt, about computing the balances of the prior period
    ''' as well. The Italian text speaks only of carry-overs from the previous period.
    ''' </summary>
    Public Function S_AskPrevBalances() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskPrevBalances = "Would you like compute previous balances and include them?"
            Case "ES"
                S_AskPrevBalances = "Quieres calcular los saldos anteriores y los incluyen?"
            Case "PO"
                S_AskPrevBalances = "Você gostaria de computar os saldos anteriores e incluí-los?"
            Case "FR"
                S_AskPrevBalances = "Souhaitez-vous calculer les soldes antérieurs et de les inclure?"
            Case Else
                S_AskPrevBalances = "Vuoi calcolare i riporti dal periodo precedente ?"
        End Select
    End Function
    ''' <summary>
    ''' Question limited to the currently selected row. It pairs with S_AskDistr, which covers the
    ''' whole record set.
    ''' </summary>
    Public Function S_AskDistrRiga() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskDistrRiga = "Would you like distribute only the row you have selected?"
            Case "ES"
                S_AskDistrRiga = "Quiere distribuir solamente la fila que ha seleccionado?"
            Case "PO"
                S_AskDistrRiga = "Você gostaria de distribuir somente a linha que você selecionou?"
            Case "FR"
                S_AskDistrRiga = "Voulez-vous distribuer que la ligne que vous avez choisi?"
            Case Else
                S_AskDistrRiga = "Vuoi ripartire solo questa riga ?"
        End Select
    End Function
    ''' <summary>
    ''' Broader distribution question. Outside English the text omits the object and just asks
    ''' whether to distribute.
    ''' </summary>
    Public Function S_AskDistr() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskDistr = "Would you like distribute the records?"
            Case "ES"
                S_AskDistr = "Quiere distribuir ?"
            Case "PO"
                S_AskDistr = "Você gostaria de distribuir ?"
            Case "FR"
                S_AskDistr = "Voulez-vous distribuer ?"
            Case Else
                S_AskDistr = "Vuoi ripartire la Registrazione ?"
        End Select
    End Function
    ''' <summary>
    ''' General question about clearing values. S_AskClearTable shares the Spanish, Portuguese and
    ''' French wording and differs only in English and Italian.
    ''' </summary>
    Public Function S_AskClear() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskClear = "Should I clear data?"
            Case "ES"
                S_AskClear = "Debo aclarar valores?"
            Case "PO"
                S_AskClear = "Devo limpar valores?"
            Case "FR"
                S_AskClear = "Dois-je effacer les valeurs?"
            Case Else
                S_AskClear = "Vuoi azzerare i campi ?"
        End Select
    End Function
    ''' <summary>
    ''' Question about removing the data of a table. Only the English and Italian texts mention a
    ''' table.
    ''' </summary>
    Public Function S_AskClearTable() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskClearTable = "Should I remove data from this table?"
            Case "ES"
                S_AskClearTable = "Debo aclarar valores?"
            Case "PO"
                S_AskClearTable = "Devo limpar valores?"
            Case "FR"
                S_AskClearTable = "Dois-je effacer les valeurs?"
            Case Else
                S_AskClearTable = "Vuoi rimuovere i dati dalla tabella?"
        End Select
    End Function
    ''' <summary>
    ''' Extraction filter question restricted to donors.
    ''' </summary>
    Public Function S_AskSoloDonor() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskSoloDonor = "Should I extract only donors?"
            Case "ES"
                S_AskSoloDonor = "Debo extraer sólo los donantes?"
            Case "PO"
                S_AskSoloDonor = "Eu deveria extrair apenas doadores?"
            Case "FR"
                S_AskSoloDonor = "Devrais-je extraire uniquement les donateurs?"
            Case Else
                S_AskSoloDonor = "Vuoi solo i donatori ?"
        End Select
    End Function
    ''' <summary>
    ''' Extraction filter question restricted to entries that have an e-mail address.
    ''' </summary>
    Public Function S_AskSoloMail() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskSoloMail = "Should I extract only these with e-mail address?"
            Case "ES"
                S_AskSoloMail = "Debo extraer sólo estos con dirección de correo electrónico?"
            Case "PO"
                S_AskSoloMail = "Eu deveria extrair apenas estes com endereço de e-mail?"
            Case "FR"
                S_AskSoloMail = "Devrais-je extraire seulement ceux-ci avec l'adresse e-mail?"
            Case Else
                S_AskSoloMail = "Vuoi estrarre solo quelli che hanno la Posta Elettronica?"
        End Select
    End Function
    ''' <summary>
    ''' Asks whether an already existing table should be replaced. Its counterpart
    ''' S_AskReplDatiEsistono concerns existing values rather than a whole table.
    ''' </summary>
    Public Function S_AskEsisteSostituisco() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskEsisteSostituisco = "Table already exists, should I replace?"
            Case "ES"
                S_AskEsisteSostituisco = "Ya existe la tabla, debo reemplazar?"
            Case "PO"
                S_AskEsisteSostituisco = "Table já existe, que eu deveria substituir?"
            Case "FR"
                S_AskEsisteSostituisco = "Tableau existe déjà, dois-je remplacer?"
            Case Else
                S_AskEsisteSostituisco = "La tabella esiste già, vuoi sostituirla?"
        End Select
    End Function
    ''' <summary>
    ''' Replace-existing-data question. S_AskUpdateDati returns the same text in every language
    ''' except English, where it says update instead of replace.
    ''' </summary>
    Public Function S_AskReplDatiEsistono() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskReplDatiEsistono = "Should I replace existing values ?"
            Case "ES"
                S_AskReplDatiEsistono = "Desea reemplazar los datos existentes?"
            Case "PO"
                S_AskReplDatiEsistono = "Você deseja substituir os dados existentes?"
            Case "FR"
                S_AskReplDatiEsistono = "Voulez-vous remplacer les données existantes?"
            Case Else
                S_AskReplDatiEsistono = "Vuoi sostituire i dati già presenti?"
        End Select
    End Function
    Public Function S_AskUpdateDati() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskUpdateDati = "Should I update existing values ?"
            Case "ES"
                S_AskUpdateDati = "Desea reemplazar los datos existentes?"
            Case "PO"
                S_AskUpdateDati = "Você deseja substituir os dados existentes?"
            Case "FR"
                S_AskUpdateDati = "Voulez-vous remplacer les données existantes?"
            Case Else
                S_AskUpdateDati = "Vuoi sostituire i dati già presenti?"
        End Select
    End Function
    ''' <summary>
    ''' Asks whether to save the parameters used to apply exchange rates.
    ''' </summary>
    Public Function S_AskUpdateParTassi() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskUpdateParTassi = "Should I save the Parameters to apply the Change Rates?"
            Case "ES"
                S_AskUpdateParTassi = "Memorizar los parámetros de aplicación de las tareas de cambio ?"
            Case "PO"
                S_AskUpdateParTassi = "Memorizar os parâmetros das taxas de câmbio a aplicar?"
            Case "FR"
                ' ChrW(&HA0) is the no-break space, so the French question mark stays on the same
                ' line as the word before it.
                S_AskUpdateParTassi = "Souvenirs des tâches de changement à appliquer" & ChrW(&HA0) & "?"
            Case Else
                S_AskUpdateParTassi = "Memorizzo i Parametri dei Tassi di Cambio da applicare?"
        End Select
    End Function
    ''' <summary>
    ''' Every variant ends with whitespace, so text a caller concatenates afterwards stays separated
    ''' from the last word.
    ''' </summary>
    Public Function S_AskReplDatiProgetto() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskReplDatiProgetto = "Should I replace the project in all records "
            Case "ES"
                S_AskReplDatiProgetto = "Debo reemplazar el proyecto en todos los registros "
            Case "PO"
                S_AskReplDatiProgetto = "Devo substituir o projeto em todos os registros  "
            Case "FR"
                S_AskReplDatiProgetto = "Dois-je remplacer le projet dans tous les records  "
            Case Else
                S_AskReplDatiProgetto = "Vuoi sostituire il progetto in tutte le registrazioni "
        End Select
    End Function
    ''' <summary>
    ''' Prompt for continuing a calculation when no exchange rate is loaded. Phrased as a question
    ''' in all five languages, so it fits a yes/no confirmation.
    ''' </summary>
    Public Function S_InfoRateMissing() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoRateMissing = "Exchange Rate is not loaded, should I calculate in any case?"
            Case "ES"
                S_InfoRateMissing = "Tipo de cambio no está cargada, debería calcular, en todo caso?"
            Case "PO"
                S_InfoRateMissing = "Taxa de Câmbio não é carregada, devo calcular em qualquer caso?"
            Case "FR"
                S_InfoRateMissing = "Taux de change est pas chargé, dois-je calculer dans tous les cas?"
            Case Else
                S_InfoRateMissing = "Tassi di Cambio non disponibile, vuoi proseguire ugualmente?"
        End Select
    End Function
    ''' <summary>
    ''' Short recalculation question. Each variant is a single word or two.
    ''' </summary>
    Public Function S_Ricalcolo() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_Ricalcolo = "Compute again?"
            Case "ES"
                S_Ricalcolo = "Computar Datos?"
            Case "PO"
                S_Ricalcolo = "Calcule?"
            Case "FR"
                S_Ricalcolo = "Calculer?"
            Case Else
                S_Ricalcolo = "Ricalcolo?"
        End Select
    End Function
    ''' <summary>
    ''' Plain missing-data message with no follow-up line. S_WrongDescription reuses this exact
    ''' first line and adds a second one.
    ''' </summary>
    Public Function S_NonCompleto() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_NonCompleto = "Data are missing!!!"
            Case "ES"
                S_NonCompleto = "Datos faltan!!!"
            Case "PO"
                S_NonCompleto = "Dados estão em falta!!!"
            Case "FR"
                S_NonCompleto = "Les données sont manquantes!!!"
            Case Else
                S_NonCompleto = "Completa i dati!!!!"
        End Select
    End Function
    Public Function S_WrongDescription() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                ' vbCrLf splits the message into two lines: the missing-data notice, then the
                ' request to check the description.
                S_WrongDescription = "Data are missing!!!" & vbCrLf & "Check your description......."
            Case "ES"
                S_WrongDescription = "Datos faltan!!!" & vbCrLf & "Revisa tu descripción......."
            Case "PO"
                S_WrongDescription = "Dados estão em falta!!!" & vbCrLf & "Verifique sua descrição......."
            Case "FR"
                S_WrongDescription = "Les données sont manquantes!!!" & vbCrLf & "Vérifiez votre descriptif......."
            Case Else
                S_WrongDescription = "Completa i dati!!!!" & vbCrLf & "Controlla la descrizione......."
        End Select
    End Function
    ''' <summary>
    ''' Same two-line layout as S_WrongDescription, but the first line reports an inconsistent value
    ''' instead of missing data.
    ''' </summary>
    Public Function S_WrongValue() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WrongValue = "Wrong value!!!" & vbCrLf & "Check your description......."
            Case "ES"
                S_WrongValue = "¡¡¡Valor incorrecto!!!" & vbCrLf & "Comprueba tu descripción......."
            Case "PO"
                S_WrongValue = "Valor errado!!!" & vbCrLf & "Verifique sua descrição......."
            Case "FR"
                S_WrongValue = "Mauvaise valeur!!!" & vbCrLf & "Vérifiez votre description......."
            Case Else
                S_WrongValue = "Valori non congruenti!!!!" & vbCrLf & "Controlla la descrizione......."
        End Select
    End Function
    ''' <summary>
    ''' Asks whether active filters should be dropped.
    ''' </summary>
    Public Function S_RemoveFilter() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_RemoveFilter = "Remove filters? "
            Case "ES"
                S_RemoveFilter = "Descartar los filtros?"
            Case "PO"
                S_RemoveFilter = "Descarte os filtros?"
            Case "FR"
                S_RemoveFilter = "Jeter les filtres?"
            Case Else
                S_RemoveFilter = "Elimino i filtri?"
        End Select
    End Function
    ''' <summary>
    ''' Every variant ends with a trailing space, so a date or detail appended by a caller stays
    ''' separated.
    ''' </summary>
    Public Function S_WrongDate() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WrongDate = "Wrong date!!! "
            Case "ES"
                S_WrongDate = "Fecha incorrecta!!! "
            Case "PO"
                S_WrongDate = "Data errada!!! "
            Case "FR"
                S_WrongDate = "Date incorrecte!!! "
            Case Else
                S_WrongDate = "Data Errata!!! "
        End Select
    End Function
    ''' <summary>
    ''' Reports that a balance is not zero. The Italian text speaks of a missing reconciliation
    ''' rather than of zero.
    ''' </summary>
    Public Function S_WrongBalance() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WrongBalance = "Balance differs from Zero!!! "
            Case "ES"
                S_WrongBalance = "El saldo difiere de cero!!! "
            Case "PO"
                S_WrongBalance = "O saldo difere de zero!!! "
            Case "FR"
                S_WrongBalance = "Le solde diffère de zéro!!! "
            Case Else
                S_WrongBalance = "Manca la quadratura!!! "
        End Select
    End Function
    ''' <summary>
    ''' Reports a date that is not valid for the eligibility of expenses. Every variant ends in an
    ''' exclamation mark and a space.
    ''' </summary>
    Public Function S_NonElDate() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_NonElDate = "Invalid Date For eligibility Of expenses ! "
            Case "ES"
                S_NonElDate = "Fecha no válida para la elegibilidad de los gastos! "
            Case "PO"
                S_NonElDate = "Data inválida para a elegibilidade das despesas! "
            Case "FR"
                S_NonElDate = "Date non valide d'éligibilité des dépenses! "
            Case Else
                S_NonElDate = "Data non valida per l'eleggibilità delle spese! "
        End Select
    End Function
    ''' <summary>
    ''' Warning that the operation cannot be undone. The English and Spanish texts say it cannot be
    ''' restored, while the Portuguese, French and Italian texts say the processing is destructive.
    ''' </summary>
    Public Function S_Distrugge() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_Distrugge = "You will  not be able to restore!!!!! "
            Case "ES"
                S_Distrugge = "Usted no podra Restaurar!!!!!!! "
            Case "PO"
                S_Distrugge = "Processing é destrutivo!!!! "
            Case "FR"
                S_Distrugge = "Le traitement est destructrice!!!!! "
            Case Else
                S_Distrugge = "L'elaborazione è distruttiva!!!!!!! "
        End Select
    End Function
    ''' <summary>
    ''' Generic confirmation question, with a trailing space in every language.
    ''' </summary>
    Public Function S_Sicuro() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_Sicuro = "Are you sure? "
            Case "ES"
                S_Sicuro = "Estás seguro? "
            Case "PO"
                S_Sicuro = "Você tem certeza? "
            Case "FR"
                S_Sicuro = "Êtes-vous sûr? "
            Case Else
                S_Sicuro = "Sei sicuro? "
        End Select
    End Function
    ''' <summary>
    ''' Confirmation question specific to deletion.
    ''' </summary>
    Public Function S_SicuroCancella() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_SicuroCancella = "Are you sure you want to delete? "
            Case "ES"
                S_SicuroCancella = "Seguro que desea eliminar? "
            Case "PO"
                S_SicuroCancella = "Tem certeza de que deseja apagar? "
            Case "FR"
                S_SicuroCancella = "Etes-vous sûr de supprimer? "
            Case Else
                S_SicuroCancella = "Sei sicuro di voler cancellare? "
        End Select
    End Function
    ''' <summary>
    ''' Statement, not a question: a warning that data will be replaced. It can be paired with
    ''' S_AskRimpiazzo, which asks for the actual consent.
    ''' </summary>
    Public Function S_Rimpiazzo() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_Rimpiazzo = "Data will be replaced!!!! "
            Case "ES"
                S_Rimpiazzo = "Serán reemplazados datos !!!! "
            Case "PO"
                S_Rimpiazzo = "Os dados serão substituídos !!!! "
            Case "FR"
                S_Rimpiazzo = "Les données seront remplacés !!!! "
            Case Else
                ' The Italian warning is more specific than the others: it says that any existing
                ' processing will be deleted and replaced.
                S_Rimpiazzo = "Se esiste già un'elaborazione sarà eliminata e sostituita!!!! "
        End Select
    End Function
    ''' <summary>
    ''' Yes/no question that asks whether to replace data, complementing the S_Rimpiazzo warning.
    ''' Unlike the others, the Portuguese variant has no trailing space.
    ''' </summary>
    Public Function S_AskRimpiazzo() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_AskRimpiazzo = "Replace Data ? "
            Case "ES"
                S_AskRimpiazzo = "Quiere reemplazar información? "
            Case "PO"
                S_AskRimpiazzo = "Você deseja substituir informações?"
            Case "FR"
                S_AskRimpiazzo = "Voulez-vous remplacer les informations? "
            Case Else
                S_AskRimpiazzo = "Sostituisco i dati? "
        End Select
    End Function
End Module
