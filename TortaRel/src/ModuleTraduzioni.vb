' Holds the client language code and a set of user-facing prompts, plus one routine that reads or
' writes a version number kept in a one-row table on the temporary database. Every S_ function
' uses the same scheme: it checks Id_LinguaClient against the codes "EN", "ES", "PO" and "FR" and
' returns a fixed text in that language. Any other value, including an unset code, falls through
' to Case Else and gets the Italian text. Id_LinguaClient must therefore be set before any prompt
' is built, or every message comes out in Italian. F_Version is independent of the language state
' and depends only on the shared temp connection and recordset.
Imports ADODB

Partial Module ModuleTraduzioni
    ''' <summary>
    ''' Language code that every S_ function tests. Only the exact values "EN", "ES", "PO" and "FR"
    ''' select a translation; anything else, including Nothing, selects Italian.
    ''' </summary>
    Public Id_LinguaClient As String
    ''' <summary>
    ''' Per-language texts that callers fill in before calling S_Ask, which returns one of them. A
    ''' field left unassigned makes S_Ask return Nothing for that language.
    ''' </summary>
    Public POR As String
    Public ENG As String
    Public ITA As String
    Public ESP As String
    Public FRA As String

    ''' <summary>
    ''' Returns the stored version number, or stores a new one when Ver is supplied. It opens the
    ''' temporary database, makes sure the Version table exists, and then reads, inserts or updates
    ''' the row with id = 1. Ver is ByRef but is never assigned here, so the caller's variable is
    ''' not changed.
    ''' </summary>
    Public Function F_Version(Optional ByRef Ver As Double = 0) As Double
        Dim sSql As String

        Dim Vers As Double
        ' Default seed value, used only when the table has no id = 1 row and no usable Ver was
        ' passed. On a first run with an empty table and no Ver, a row with Version 3 is inserted
        ' and 3 is returned.
        Vers = 3
        ' When IsNt(Ver) is False, the passed value replaces the default. The same value is then
        ' written whether the row is new or already present.
        If IsNt(Ver) = False Then Vers = Ver
        ' Errors are ignored from here on. The CREATE TABLE below fails whenever the table already
        ' exists, and without this the routine would stop on every call after the first.
        On Error Resume Next
        ' Opens cn_temp, which the statements below use and which is closed again at the end of
        ' the routine.
        Call ApriDbSede.Apri_SCTemp()
        ' The Version column is int, so a fractional Ver is stored as an integer by the database.
        ' A later read can return a different number than the one written.
        sSql = "Create table Version (id int null, Version int not null default 1 )"
        cn_temp.Execute(sSql)
        ' A keyset cursor with pessimistic locking makes the recordset updatable, which the AddNew
        ' and Update calls below require.
        rrcd1.Open("select * from Version where id = 1", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' No row with id = 1 exists yet (new table or deleted row), so one is created holding
        ' Vers, which is either 3 or the passed Ver.
        If rrcd1.EOF = True Then
            rrcd1.AddNew()
            rrcd1.Fields("id").Value = 1
            rrcd1.Fields("Version").Value = Vers
            rrcd1.Update()
        Else
            ' The row exists and a version was passed, so it is overwritten. Vers already equals
            ' Ver from the earlier assignment, so the stored value and the returned value match.
            If IsNt(Ver) = False Then
                rrcd1.Fields("Version").Value = Ver
                rrcd1.Update()
            Else
                ' Read mode. The stored value is returned only when IsNt does not reject it;
                ' otherwise the default 3 is returned.
                If IsNt(rrcd1.Fields("Version").Value) = False Then Vers = rrcd1.Fields("Version").Value
            End If
        End If
        rrcd1.Close()
        ' The connection is closed on every call, so callers cannot count on cn_temp staying open
        ' after F_Version returns.
        cn_temp.Close()

        Return Vers
    End Function

    ''' <summary>
    ''' Picks one of the five caller-filled fields by language code, instead of a built-in string
    ''' like the other S_ functions.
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
            ' The Italian field doubles as the fallback for any unlisted or empty code.
            Case Else
                Return ITA
        End Select

    End Function
    ''' <summary>
    ''' Prompt text asking whether financial entries should be included as well. Each language
    ''' branch returns a literal, so the result is never Nothing.
    ''' </summary>
    Public Function S_AskFinanceToo() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Do you want your financial tabs too? "
            Case "ES"
                Return "Quieres que tus pestañas financieros también?"

            Case "PO"
                Return "Você quer que seus guias financeiros também?"
            Case "FR"
                Return "Voulez-vous vos onglets financiers trop?"
            Case Else
                Return "Vuoi anche i movimenti finanziari ?"
        End Select

    End Function
    ''' <summary>
    ''' Question text about computing the balance, in the current client language.
    ''' </summary>
    Public Function S_AskBalances() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Would you like compute the balance ?"
            Case "ES"
                Return "Quieres calcular el saldo ?"

            Case "PO"
                Return "Você gostaria de computar saldo ?"
            Case "FR"
                Return "Souhaitez-vous calculer les soldes?"
            Case Else
                Return "Vuoi calcolare il saldo ?"
        End Select
    End Function

    ''' <summary>
    ''' Question text about computing and including previous-period balances. Like the others, it is
    ''' chosen only by the language code.
    ''' </summary>
    Public Function S_AskPrevBalances() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Would you like compute previous balances and include them?"
            Case "ES"
                Return "Quieres calcular los saldos anteriores y los incluyen?"

            Case "PO"
                Return "Você gostaria de computar os saldos anteriores e incluí-los?"
            Case "FR"
                Return "Souhaitez-vous calculer les soldes antérieurs et de les inclure?"
            Case Else
                Return "Vuoi calcolare i riporti dal periodo precedente ?"
        End Select
    End Function
    ''' <summary>
    ''' Question text about distributing only the selected row; Italian is returned for any code not
    ''' listed.
    ''' </summary>
    Public Function S_AskDistrRiga() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Would you like distribute only the row you have selected?"
            Case "ES"
                Return "Quiere distribuir solamente la fila que ha seleccionado?"

            Case "PO"
                Return "Você gostaria de distribuir somente a linha que você selecionou?"
            Case "FR"
                Return "Voulez-vous distribuer que la ligne que vous avez choisi?"
            Case Else
                Return "Vuoi ripartire solo questa riga ?"
        End Select
    End Function

    ''' <summary>
    ''' Confirmation text for clearing values.
    ''' </summary>
    Public Function S_AskClear() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I clear data?"
            Case "ES"
                Return "Debo aclarar valores?"

            Case "PO"
                Return "Devo limpar valores?"
            Case "FR"
                Return "Dois-je effacer les valeurs?"
            Case Else
                Return "Vuoi azzerare i campi ?"
        End Select
    End Function

    ''' <summary>
    ''' Question text about restricting an extraction to donors.
    ''' </summary>
    Public Function S_AskSoloDonor() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I extract only donors?"
            Case "ES"
                Return "Debo extraer sólo los donantes?"

            Case "PO"
                Return "Eu deveria extrair apenas doadores?"
            Case "FR"
                Return "Devrais-je extraire uniquement les donateurs?"
            Case Else
                Return "Vuoi solo i donatori ?"
        End Select
    End Function
    ''' <summary>
    ''' Question text about extracting only records that have an e-mail address. The Italian branch
    ''' is also the result for an unset code.
    ''' </summary>
    Public Function S_AskSoloMail() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I extract only these with e-mail address?"
            Case "ES"
                Return "Debo extraer sólo estos con dirección de correo electrónico?"

            Case "PO"
                Return "Eu deveria extrair apenas estes com endereço de e-mail?"
            Case "FR"
                Return "Devrais-je extraire seulement ceux-ci avec l'adresse e-mail?"
            Case Else
                Return "Vuoi estrarre solo quelli che non hanno la Posta Elettronica?"
        End Select
    End Function

    ''' <summary>
    ''' Text shown when a table already exists, asking whether to replace it.
    ''' </summary>
    Public Function S_AskEsisteSostituisco() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Table already exists, should I replace?"
            Case "ES"
                Return "Ya existe la tabla, debo reemplazar?"

            Case "PO"
                Return "Table já existe, que eu deveria substituir?"
            Case "FR"
                Return "Tableau existe déjà, dois-je remplacer?"
            Case Else
                Return "La tabella esiste già, vuoi sostituirla?"
        End Select
    End Function

    ''' <summary>
    ''' Question text about replacing existing values.
    ''' </summary>
    Public Function S_AskReplDatiEsistono() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I replace existing values ?"
            Case "ES"
                Return "Desea reemplazar los datos existentes?"

            Case "PO"
                Return "Você deseja substituir os dados existentes?"
            Case "FR"
                Return "Voulez-vous remplacer les données existantes?"
            Case Else
                Return "Vuoi sostituire i dati già presenti?"
        End Select
    End Function
    ''' <summary>
    ''' Question text about updating existing values. The ES, PO and FR branches return the same
    ''' texts as S_AskReplDatiEsistono.
    ''' </summary>
    Public Function S_AskUpdateDati() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I update existing values ?"
            Case "ES"
                Return "Desea reemplazar los datos existentes?"

            Case "PO"
                Return "Você deseja substituir os dados existentes?"
            Case "FR"
                Return "Voulez-vous remplacer les données existantes?"
            Case Else
                Return "Vuoi sostituire i dati già presenti?"
        End Select
    End Function
    ''' <summary>
    ''' Each language returns a sentence that ends in a space rather than a question mark, so the
    ''' returned text is unfinished as it stands.
    ''' </summary>
    Public Function S_AskReplDatiProgetto() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I replace the project in all records "
            Case "ES"
                Return "Debo reemplazar el proyecto en todos los registros "

            Case "PO"
                Return "Devo substituir o projeto em todos os registros  "
            Case "FR"
                Return "Dois-je remplacer le projet dans tous les records  "
            Case Else
                Return "Vuoi sostituire il progetto in tutte le registrazioni "
        End Select
    End Function


    ''' <summary>
    ''' Question text shown when no exchange rate is loaded, asking whether to calculate anyway.
    ''' </summary>
    Public Function S_InfoRateMissing() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Exchange Rate is not loaded, should I calculate in any case?"
            Case "ES"
                Return "Tipo de cambio no está cargada, debería calcular, en todo caso?"

            Case "PO"
                Return "Taxa de Câmbio não é carregada, devo calcular em qualquer caso?"
            Case "FR"
                Return "Taux de change est pas chargé, dois-je calculer dans tous les cas?"
            Case Else
                Return "Tassi di Cambio non disponibile, vuoi proseguire ugualmente?"
        End Select
    End Function

    ''' <summary>
    ''' Short question text about recomputing.
    ''' </summary>
    Public Function S_Ricalcolo() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Compute again?"
            Case "ES"
                Return "Computar Datos?"

            Case "PO"
                Return "Calcule?"
            Case "FR"
                Return "Calculer?"
            Case Else
                Return "Ricalcolo?"
        End Select
    End Function

    ''' <summary>
    ''' Warning text about missing data.
    ''' </summary>
    Public Function S_NonCompleto() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Data are missing!!!"
            Case "ES"
                Return "Datos faltan!!!"

            Case "PO"
                Return "Dados estão em falta!!!"

            Case "FR"
                Return "Les données sont manquantes!!!"
            Case Else
                Return "Completa i dati!!!!"
        End Select

    End Function
    ''' <summary>
    ''' Question text about removing filters.
    ''' </summary>
    Public Function S_RemoveFilter() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Remove filters? "
            Case "ES"
                Return "Descartar los filtros?"

            Case "PO"
                Return "Descarte os filtros?"

            Case "FR"
                Return "Jeter les filtres?"
            Case Else
                Return "Elimino i filtri?"
        End Select

    End Function
    ''' <summary>
    ''' Warning text about an invalid date; every branch ends with a trailing space.
    ''' </summary>
    Public Function S_WrongDate() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Wrong date!!! "
            Case "ES"
                Return "Fecha incorrecta!!! "

            Case "PO"
                Return "Data errada!!! "

            Case "FR"
                Return "Date incorrecte!!! "
            Case Else
                Return "Data Errata!!! "
        End Select

    End Function


    ''' <summary>
    ''' Warning text returned by language code; the EN and Italian branches refer to a balance that
    ''' is not zero.
    ''' </summary>
    Public Function S_WrongBalance() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Balance differs from Zero!!! "
            Case "ES"
                Return "Fecha incorrecta!!! "

            Case "PO"
                Return "Data errada!!! "

            Case "FR"
                Return "Date incorrecte!!! "
            Case Else
                Return "Manca la quadratura!!! "
        End Select

    End Function

    ''' <summary>
    ''' Warning text about a date that is not valid for expense eligibility.
    ''' </summary>
    Public Function S_NonElDate() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Invalid date for eligibility of expenses ! "
            Case "ES"
                Return "Fecha no válida para la elegibilidad de los gastos! "

            Case "PO"
                Return "Data inválida para a elegibilidade das despesas! "

            Case "FR"
                Return "Date non valide d'éligibilité des dépenses! "
            Case Else
                Return "Data non valida per l'eleggibilità delle spese! "
        End Select

    End Function
    ''' <summary>
    ''' Warning that the operation cannot be undone, usually shown before S_Sicuro or a similar
    ''' confirmation.
    ''' </summary>
    Public Function S_Distrugge() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "You will  not be able to restore!!!!! "
            Case "ES"
                Return "Usted no podra Restaurar!!!!!!! "

            Case "PO"
                Return "Processing é destrutivo!!!! "

            Case "FR"
                Return "Le traitement est destructrice!!!!! "
            Case Else
                Return "L'elaborazione è distruttiva!!!!!!! "
        End Select

    End Function
    ''' <summary>
    ''' Generic confirmation question.
    ''' </summary>
    Public Function S_Sicuro() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Are you sure? "
            Case "ES"
                Return "Estás seguro? "

            Case "PO"
                Return "Você tem certeza? "

            Case "FR"
                Return "Êtes-vous sûr? "
            Case Else
                Return "Sei sicuro? "
        End Select

    End Function
    ''' <summary>
    ''' Confirmation text before deleting.
    ''' </summary>
    Public Function S_SicuroCancella() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Are you sure you wont delete? "
            Case "ES"
                Return "Seguro que usted no elimina? "

            Case "PO"
                Return "Tem certeza de que não vai apagar? "

            Case "FR"
                Return "Etes-vous sûr de supprimer? "
            Case Else
                Return "Sei sicuro di voler cancellare? "
        End Select

    End Function

    ''' <summary>
    ''' Warning that existing data will be replaced.
    ''' </summary>
    Public Function S_Rimpiazzo() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Data will be replaced!!!! "
            Case "ES"
                Return "Serán reemplazados datos !!!! "

            Case "PO"
                Return "Os dados serão substituídos !!!! "

            Case "FR"
                Return "Les données seront remplacés !!!! "
            Case Else
                Return "Se esiste già un'elaborazione sarà eliminata e sostituita!!!! "
        End Select

    End Function
    ''' <summary>
    ''' Question text about replacing data.
    ''' </summary>
    Public Function S_AskRimpiazzo() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Return "Replace Data ? "
            Case "ES"
                Return "Quiere reemplazar información? "

            Case "PO"
                Return "Você deseja substituir informações?"

            Case "FR"
                Return "Voulez-vous remplacer les informations? "
            Case Else
                Return "Sostituisco i dati? "
        End Select

    End Function
    ''' <summary>
    ''' Question text about replacing data. The PO and FR branches return the same texts as
    ''' S_AskRimpiazzo.
    ''' </summary>
    Public Function S_AskRimpiazzoField() As String
        On Error Resume Next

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
    ''' Question text about replacing exchange rates. The PO and Italian branches return the generic
    ''' replace-data wording.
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
    ''' Question text about replacing data, with wording close to S_AskRimpiazzo.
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
    ''' Every branch joins two sentences with vbCrLf, so a message box shows the text on two lines.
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
    ''' Question text about saving, in the current client language.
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
End Module
