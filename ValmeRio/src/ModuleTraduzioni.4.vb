' Supplies user-facing message and hint texts in several languages, with one parameterless
' function per message. Every function follows the same pattern: it reads the shared
' Id_LinguaClient value, compares it with the codes "EN", "ES", "PO" and "FR", and returns the
' matching literal. Case Else returns the Italian text for any other value. No function keeps
' state of its own, so the only input is Id_LinguaClient as it stands at the moment of the call,
' and the functions can be called in any order. Being a Partial Module, its members join the rest
' of ModuleTraduzioni and can be called without qualification.
Partial Module ModuleTraduzioni

    ''' <summary>
    ''' Returns the Ctrl+B hint about using a badge to move a block of records. Every variant ends
    ''' with two spaces, so the text can be joined to other hint strings without losing a separator.
    ''' </summary>
    Public Function S_InfoCtrlB_MoveRcd() As String
        ' On Error Resume Next swallows any error raised while Id_LinguaClient is read or the
        ' value is returned, so it never reaches the caller. The same line opens every function in
        ' the module.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + B using Badge to move block of records  "
            Case "ES"
                Return "<Ctrl> + B Usar Badge para over a grupos de registros  "
            Case "PO"
                Return "<Ctrl> + B Mover BADGE para grupos de registros  "
            Case "FR"
                Return "<Ctrl> + B Badge Déplacer vers des groupes d'enregistrements  "
            ' Case Else is the Italian default. Any code other than the four listed, for example
            ' "IT" or "DE", returns this text.
            Case Else
                Return "<Ctrl> + B Usare il Badge per muovere gruppi di registrazioni  "
        End Select
    End Function

    ''' <summary>
    ''' Returns the Ctrl+P hint for changing the reporting project. Each language variant ends with
    ''' a single space, like the other shortcut hints.
    ''' </summary>
    Public Function S_InfoCtrlP_AmendPrj() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + P to amend reporting project "
            Case "ES"
                Return "<Ctrl> + P para  Cambio proyecto por la presentación de informes "
            Case "PO"
                Return "<Ctrl> + P para  Mudança projeto de relatórios "
            Case "FR"
                Return "<Ctrl> + P pour le changement de projet "
            Case Else
                Return "<Ctrl> + P per Cambiare il progetto di rendicontazione "
        End Select
    End Function

    ''' <summary>
    ''' Returns the Ctrl+R hint for removing filters. The non-English variants speak of removing all
    ''' filters, while the English one just says filters.
    ''' </summary>
    Public Function S_InfoCtrlR_RemFilters() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + R to remove filters "
            Case "ES"
                Return "<Ctrl> + R para Borrar todos los filtros "
            Case "PO"
                Return "<Ctrl> + R para Remover todos os filtros "
            Case "FR"
                Return "<Ctrl> + R pour Supprimer tous les filtres "
            Case Else
                Return "<Ctrl> + R per Rimuovere tutti i filtri "
        End Select
    End Function

    ''' <summary>
    ''' Returns the Ctrl+V hint for setting the currency to the euro. The literal contains the €
    ''' character, so the source file must be saved in an encoding that keeps it.
    ''' </summary>
    Public Function S_InfoCtrlV_AmendToEuro() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + V to modify currency to  €  "
            Case "ES"
                Return "<Ctrl> + V configurar Moneda € "
            Case "PO"
                Return "<Ctrl> + V para definir Moeda € "
            Case "FR"
                Return "<Ctrl> + V pour définir la devise € "
            Case Else
                Return "<Ctrl> + V per Impostare la Valuta  €  "
        End Select
    End Function

    ''' <summary>
    ''' Returns a reminder to check a schedule. Every variant except English ends on a preposition
    ''' followed by a space ("di ", "de ", "des "). The text therefore reads as the opening of a
    ''' sentence, with the subject to be appended after it.
    ''' </summary>
    Public Function S_Info_Remind() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "You need control scheduled bills "
            Case "ES"
                Return "Recuerde revisar el calendario de "
            Case "PO"
                Return "Lembre-se de Verificar o calendário de "
            Case "FR"
                Return "Pensez à vérifier le calendrier des "
            Case Else
                Return "Ricordati di controllare lo scadenziario di  "
        End Select
    End Function
    ''' <summary>
    ''' Returns the message shown when there are no invoices to be submitted.
    ''' </summary>
    Public Function S_Info_NoInvoices() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "No innvoices are duty!!! "
            Case "ES"
                Return "Ninguna cuenta que se presentará !!! "
            Case "PO"
                Return "No projeto de lei a ser apresentado !!! "
            Case "FR"
                Return "Aucun projet de loi qui sera présenté !!! "
            Case Else
                Return "Nessuna Fattura da presentare!!! "
        End Select
    End Function


    ''' <summary>
    ''' Returns a refusal in two lines: the chosen code is not a donor while donors are being
    ''' removed. vbCrLf joins the lines, so the caller gets one string with a line break in it. For
    ''' example, the English text breaks after "remove a Donor " and continues with "You are not
    ''' enabled to do ".
    ''' </summary>
    Public Function S_Don_Canc_NotAllowed() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                ' The line-continuation underscore splits only the source line. The returned value
                ' is still a single string.
                Return "The code you have choosen is not a Donor and you decided to remove a Donor " & vbCrLf _
                        & "You are not enabled to do "
            Case "ES"
                Return "El código elegido no es un donante y quiere eliminar los donantes.  " & vbCrLf _
                    & "Operación no permitida !!!! "
            Case "PO"
                Return "O código escolhido não é um doador e você quer eliminar o doADODB.  " & vbCrLf _
                    & "Operação não permitida !!!! "
            Case "FR"
                Return "Le code choisi est pas un donneur et que vous voulez éliminer les bailleurs de fonds. " & vbCrLf _
                    & "Opération non autorisée !!!!  "
            Case Else
                Return "Il codice scelto non è di un donatore e si vogliono eliminare dei donatori. " & vbCrLf _
                    & "Operazione non consentita!!!! "
        End Select
    End Function

    ''' <summary>
    ''' Returns the message that the branch (sede) has already been entered.
    ''' </summary>
    Public Function S_Sede_EsisteGia() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Branch already exists!!! "
            Case "ES"
                Return "Oficina ya instalado !! "
            Case "PO"
                Return "Office já instalada !! "
            Case "FR"
                Return "Bureau déjà installé !! "
            Case Else
                Return "Sede già inserita !! "
        End Select
    End Function

    ''' <summary>
    ''' Returns the message that the value is already used in the database, so the operation cannot
    ''' go on.
    ''' </summary>
    Public Function S_DatoUsato() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "The value is used in DataBase, you may not proceed!!!!!! "
            Case "ES"
                Return "Como ya se utiliza en DataBase !!!! No se puede ir ............ "
            Case "PO"
                Return "Como já utilizado na DataBase !!!! Você não pode ir ............ "
            Case "FR"
                Return "Comme déjà utilisé en DataBase !!!! Vous ne pouvez pas aller ........ .. "
            Case Else
                Return "Dato già utilizzato nel Database!!!! Non è possibile proseguire.......... "
        End Select
    End Function

    ''' <summary>
    ''' Returns the refusal to save when the chart-of-accounts classification is missing. The
    ''' English text ties this to budget lines that are not connected to the main chart of accounts.
    ''' </summary>
    Public Function S_MancaPdC() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Budget lines is/are non connected to Main Chart of Account, save is not allowed!!!!! "
            Case "ES"
                Return "Falta clasificaciones de cuentas, no se puede salvar "
            Case "PO"
                Return "Houve classificações carregados de contas, você não pode salvar "
            Case "FR"
                Return "Manque de comptes, vous ne pouvez pas enregistrer "
            Case Else
                Return "Non è stata caricata la classificazione dei conti, non è possibile salvare!!!!! "
        End Select
    End Function

    ''' <summary>
    ''' Returns a duplicate-key message that asks for the number to be changed. S_DoubledNA below
    ''' gives a shorter duplicate-key text without that request.
    ''' </summary>
    Public Function S_KeyDoubled() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Key is doubled, please replace Number!!! "
            Case "ES"
                Return "Clave duplicada! Vuelva a colocar el número "
            Case "PO"
                Return "Chave duplicada! Substituir o número "
            Case "FR"
                Return "Dupliquer compte! Remplacer le nombre  "
            Case Else
                Return "Chiave duplicata ! Sostituire il Numero "
        End Select
    End Function
    ''' <summary>
    ''' Returns the message that the chosen account cannot be used or entered.
    ''' </summary>
    Public Function S_WrongAccount() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "You cannot use this Account!!! "
            Case "ES"
                Return "No se puede entrar en esta cuenta !!! "
            Case "PO"
                Return "Você não pode entrar nessa conta !!! "
            Case "FR"
                Return "Vous ne pouvez pas entrer dans ce compte !!! "
            Case Else
                Return "Non è possibile inserire questo conto!!! "
        End Select
    End Function

    ''' <summary>
    ''' Returns a generic wrong-selection message that carries no detail about what was selected.
    ''' </summary>
    Public Function S_WrongSelectio() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Wrong selection!!! "
            Case "ES"
                Return "Error en la selección  !!! "
            Case "PO"
                Return "Seleção erro !!! "
            Case "FR"
                Return "Erreur de Sélection !!! "
            Case Else
                Return "Errore selezione!!! "
        End Select
    End Function

    ''' <summary>
    ''' Returns a generic wrong-data warning in every language.
    ''' </summary>
    Public Function S_WrongData() As String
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
                Return "Dati Errati, fai attenzione!!!! "
        End Select
    End Function


    ''' <summary>
    ''' Returns the message that the expenditure detail contains an error.
    ''' </summary>
    Public Function S_WrongExp() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Check expenditures, there is an error!!!! "
            Case "ES"
                Return "Error en detalle los costos !!!! "
            Case "PO"
                Return "Erro em detalhe os custos !!!! "
            Case "FR"
                Return "Erreur en détail les coûts !!!! "
            Case Else
                Return "Errore nel dettaglio delle spese!!!! "
        End Select
    End Function

    ''' <summary>
    ''' Returns the request for a budget amendment date, used when no amendment exists yet. The
    ''' non-English variants say the amendment date must be entered first.
    ''' </summary>
    Public Function S_WrongDateAmend() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Amendment is missing, please enter date!!!! "
            Case "ES"
                Return "No hay una revisión del Presupuesto, Enter fecha de revisión !!! "
            Case "PO"
                Return "Não há nenhuma revisão do Orçamento, Enter data de revisão !!! "
            Case "FR"
                Return "Il n'y a pas de révision du Budget, Entrez la date de révision !!! "
            Case Else
                Return "Non esiste la revisione di Budget, Inserire prima la data di revisione!!! "
        End Select
    End Function


    ''' <summary>
    ''' Returns the message that the branch has not loaded the NGO budget. The English variant says
    ''' only that the NGO budget is missing.
    ''' </summary>
    Public Function S_NgoBdgtMiss() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "NGO's Budget is missing "
            Case "ES"
                Return "El asiento  no cargar Presupuesto de la ONG  "
            Case "PO"
                Return "A sede não carregou Orçamento a ONG  "
            Case "FR"
                Return "Le siègene pas téléchargé les Budget de ONG   "
            Case Else
                Return "La sede non ha caricato il Budget dell'ONG "
        End Select
    End Function

    ''' <summary>
    ''' Returns the prompt to select a row.
    ''' </summary>
    Public Function S_Select_Row() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Select a Row!!! "
            Case "ES"
                Return "Seleccionar una línea !!! "
            Case "PO"
                Return "Selecione uma linha !!! "
            Case "FR"
                Return "Sélectionnez une ligne !!! "
            Case Else
                Return "Seleziona una riga!!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns the prompt to choose a currency.
    ''' </summary>
    Public Function S_SelCurr() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Choose currency "
            Case "ES"
                Return "Selecciona moneda "
            Case "PO"
                Return "Seleciona uma moeda "
            Case "FR"
                Return "Choisir la devise "
            Case Else
                Return "Seleziona la Valuta "
        End Select
    End Function


    ''' <summary>
    ''' Returns the prompt to choose a donor.
    ''' </summary>
    Public Function S_SelDonor() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Please choose donor "
            Case "ES"
                Return "Seleccione el Dador "
            Case "PO"
                Return "Selecione o Doador "
            Case "FR"
                Return "Sélectionnez le Donateur "
            Case Else
                Return "Seleziona il Donatore "
        End Select
    End Function

    ''' <summary>
    ''' Returns the prompt to choose a project.
    ''' </summary>
    Public Function S_SelProj() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Please choose Project "
            Case "ES"
                Return "Seleccione el proyecto "
            Case "PO"
                Return "Selecione o projeto "
            Case "FR"
                Return "Sélectionnez le projet "
            Case Else
                Return "Seleziona il progetto "
        End Select
    End Function

    ''' <summary>
    ''' Returns the message that an amount is wrong.
    ''' </summary>
    Public Function S_WrongAmount() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Amount is wrong!!! "
            Case "ES"
                Return "Monto incorrecta "
            Case "PO"
                Return "Valor errado "
            Case "FR"
                Return "Montant inexact "
            Case Else
                Return "Importo errato!!! "
        End Select
    End Function

    ''' <summary>
    ''' Returns the prompt to choose a branch. The non-English variants end with exclamation marks,
    ''' the English one does not.
    ''' </summary>
    Public Function S_SelBranch() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Please choose a Branch "
            Case "ES"
                Return "Seleccionar un oficina !!! "
            Case "PO"
                Return "Selecione um local !!! "
            Case "FR"
                Return "Choisissez un emplacement !!! "
            Case Else
                Return "Seleziona una sede!!! "
        End Select
    End Function

    ''' <summary>
    ''' Returns the confirmation question asked before cost-recovery forecasts are imported from an
    ''' Excel file. The existing records for the branch named in the file are reloaded, work is done
    ''' one branch at a time, and the file may hold only one branch. Each variant ends with the
    ''' question, so the text suits a yes/no prompt.
    ''' </summary>
    Public Function S_SicFinPlanExpRec() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                ' The English variant has three lines and the others have five, so callers should
                ' not assume a fixed number of lines.
                Return "Expenditures recovery for the Branch in the file will replace old records, they will be erased! " & vbCrLf _
                    & "Branch is selected from excel file it could contaimn only one, to avoid confusion " & vbCrLf _
                    & " Should proceed? "
            Case "ES"
                Return "Ellos se cobrarán todas las previsiones de recuperación de costos Ong " & vbCrLf _
                    & "asiento en el archivo que está importando " & vbCrLf _
                    & "El procesamiento se realiza por el sitio " & vbCrLf _
                    & "y el archivo de Excel puede contener sólo un sede  " & vbCrLf _
                    & " Estás seguro?  "
            Case "PO"
                Return "Eles serão cobradas todas as previsões de recuperação custa Ong " & vbCrLf _
                    & "assento no arquivo que você está importando " & vbCrLf _
                    & "O processamento é feito pelo site de " & vbCrLf _
                    & "eo arquivo excel pode conter apenas um sede  " & vbCrLf _
                    & " Você tem certeza?  "
            Case "FR"
                Return "Ils seront facturés toutes les prévisions de reprise coûte Ong " & vbCrLf _
                    & "siège dans le fichier que vous importez " & vbCrLf _
                    & "Le traitement est effectué par site " & vbCrLf _
                    & "et le fichier Excel peut contenir qu'un seul siège " & vbCrLf _
                    & "vous êtes sûr?  "
            ' The Italian default also has five lines joined by vbCrLf and ends with the question
            ' in capitals.
            Case Else
                Return "Saranno ricaricate tutte le previsioni di Recupero Oneri Ong  " & vbCrLf _
                    & "della sede contenuta nel file che stai per importare  " & vbCrLf _
                    & "L'elaborazione è fatta per sede  " & vbCrLf _
                    & "ed il file di excel può contenere una sola sede " & vbCrLf _
                    & "SEI  SICURO ? "
        End Select
    End Function


    ''' <summary>
    ''' Returns the completion message. Only the English variant adds exclamation marks.
    ''' </summary>
    Public Function S_Done() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Done!!!!! "
            Case "ES"
                Return "Hecho "
            Case "PO"
                Return "Feito "
            Case "FR"
                Return "Terminé "
            Case Else
                Return "Fatto "
        End Select
    End Function

    ''' <summary>
    ''' Returns the message that the fund-transfer accounts have not been entered.
    ''' </summary>
    Public Function S_MissAccTransf() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Accounts for Transfers are not entered "
            Case "ES"
                Return "Cuentas para las Transferencias no se introducen "
            Case "PO"
                Return "Contas para as Transferências não são registados "
            Case "FR"
                Return "Comptes pour les Transferts ne sont pas entrés "
            Case Else
                Return "Conti dei trasferimenti fondi con caricati "
        End Select
    End Function

    ''' <summary>
    ''' Returns the refusal to delete or change a VAT record. Unlike most texts here, these literals
    ''' have no trailing space, so a caller that appends text must add its own separator.
    ''' </summary>
    Public Function S_NotDelVat() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "VAT record, delete/amend is not allowed!!!!"
            Case "ES"
                Return "Registro del IVA, no se puede borrar / modificar!"
            Case "PO"
                Return "O registro de IVA, você não pode excluir / alterar!"
            Case "FR"
                Return "Enregistrement de la TVA, vous ne pouvez pas supprimer / modifier!"
            Case Else
                Return "Registrazione IVA, non è possibile cancellare/modificare!"
        End Select
    End Function

    ''' <summary>
    ''' Returns the delete confirmation question, worded as a yes/no question in every language.
    ''' </summary>
    Public Function S_Delete() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Delete it? "
            Case "ES"
                Return "Quieres eliminar? "
            Case "PO"
                Return "Você quer excluir? "
            Case "FR"
                Return "Voulez-vous supprimer? "
            Case Else
                Return "Vuoi cancellare? "
        End Select
    End Function
    ''' <summary>
    ''' Returns the message that duplicate keys are not allowed.
    ''' </summary>
    Public Function S_DoubledNA() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Doubled Keys are not allowed!!!!!! "
            Case "ES"
                Return "Clave duplicada !!!!!!!!!!! "
            Case "PO"
                Return "Chave duplicada !!!!!!!!!!! "
            Case "FR"
                Return "Clé en double !!!!!!!!!!! "
            Case Else
                Return "Chiavi Duplicate non ammesse!!!!!!!!!!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns the prompt to enter a date.
    ''' </summary>
    Public Function S_EnterDate() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Enter Date "
            Case "ES"
                Return "Introduzca la fecha "
            Case "PO"
                Return "Digite a data "
            Case "FR"
                Return "Entrez la date "
            Case Else
                Return "Inserire la data "
        End Select
    End Function
End Module
