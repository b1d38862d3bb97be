' Returns the user-facing text for keyboard-shortcut hints, reminders and validation messages in
' the language held in Id_LinguaClient. Every function follows one pattern: it turns on On Error
' Resume Next, sets its own result to an empty string, then overwrites that result inside a Select
' Case on Id_LinguaClient. The codes EN, ES, PO and FR select English, Spanish, Portuguese and
' French literals, and any other code falls to Case Else, which returns Italian, so Italian is the
' default language. The functions keep no state and do not call each other, so they can be called
' in any order. Their only shared input is Id_LinguaClient, which is read afresh on each call.
Partial Module ModuleTraduzioni

    ''' <summary>
    ''' Builds the Ctrl+B hint for showing unchecked records. S_InfoCtrlB_MoveRcd returns the same
    ''' "&lt;Ctrl&gt; + B" prefix with different wording, so which hint appears depends only on
    ''' which of the two functions the caller uses.
    ''' </summary>
    Public Function S_InfoCtrlB_UnChecked() As String

        ' On Error Resume Next makes a runtime error inside the body continue with the next
        ' statement instead of propagating, so this function does not raise errors to its caller.
        On Error Resume Next

        ' Assigning to the function name sets the return value. Because Case Else below always
        ' assigns, this empty string is normally overwritten; it survives only if an error is
        ' skipped before any branch runs.
        S_InfoCtrlB_UnChecked = ""

        ' The value is matched against exact two-letter codes. For example, Id_LinguaClient = "PO"
        ' selects the Portuguese text, while "IT", "DE" or any other unlisted code reaches Case
        ' Else.
        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlB_UnChecked = "<Ctrl> + B Un-Checked Records "

            Case "ES"

                S_InfoCtrlB_UnChecked = "<Ctrl> + B Movimientos no surgieron "

            Case "PO"

                S_InfoCtrlB_UnChecked = "<CTRL> + B Movimentos não surgiram "

            Case "FR"

                S_InfoCtrlB_UnChecked = "<Ctrl> + B Mouvements pas surgi "

            ' Case Else is the Italian default and catches every code not listed above, so adding
            ' a language means adding a new Case to each function below.
            Case Else

                ' The Italian literal ends with three trailing spaces and the other languages end
                ' with one, so the length of the returned text differs by language. Code that
                ' measures, aligns or trims these hints should not assume a fixed padding.
                S_InfoCtrlB_UnChecked = "<Ctrl> + B Movimenti non spuntati   "

        End Select

    End Function

    Public Function S_InfoCtrlE_All() As String

        On Error Resume Next

        S_InfoCtrlE_All = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlE_All = "<Ctrl> + E All Records "

            Case "ES"

                S_InfoCtrlE_All = "<Ctrl> + E Todos los movimientos "

            Case "PO"

                S_InfoCtrlE_All = "<Ctrl> + E todos os movimentos "

            Case "FR"

                S_InfoCtrlE_All = "<Ctrl> + E Tous les mouvements "

            Case Else

                S_InfoCtrlE_All = "<Ctrl> + E Tutti i movimenti   "

        End Select

    End Function

    ''' <summary>
    ''' Returns the hint that double-clicking a record opens it for editing. It names a mouse action
    ''' rather than a Ctrl shortcut, but it uses the same language switch and Italian fallback as
    ''' the shortcut hints.
    ''' </summary>
    Public Function S_Info_DblClick() As String

        On Error Resume Next

        S_Info_DblClick = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_Info_DblClick = "DoubleClick to modify  record  "

            Case "ES"

                S_Info_DblClick = "DoubleClick para corregir "

            Case "PO"

                S_Info_DblClick = "DoubleClick para corrigir "

            Case "FR"

                S_Info_DblClick = "DoubleClick pour corriger "

            Case Else

                S_Info_DblClick = "DoubleClick per correggere   "

        End Select

    End Function
    ''' <summary>
    ''' Ctrl+F hint for filtering by project. As in the other hints, the trailing spaces in each
    ''' literal are part of the returned value.
    ''' </summary>
    Public Function S_InfoCtrlF_Project() As String

        On Error Resume Next

        S_InfoCtrlF_Project = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlF_Project = "<Ctrl> + F to filter by project "

            Case "ES"

                S_InfoCtrlF_Project = "<Ctrl> + F a filtrar proyecto "

            Case "PO"

                S_InfoCtrlF_Project = "<Ctrl> + F para filtrar por projeto "

            Case "FR"

                S_InfoCtrlF_Project = "<Ctrl> + F pour filtrer par projet "

            Case Else

                S_InfoCtrlF_Project = "<Ctrl> + F Per filtrare per progetto  "

        End Select

    End Function

    ''' <summary>
    ''' Double-click hint for filtering, the mouse counterpart of the Ctrl+F filter above. English,
    ''' Spanish and French end with two spaces, Portuguese with one and Italian with three.
    ''' </summary>
    Public Function S_InfoDbC_F() As String

        On Error Resume Next

        S_InfoDbC_F = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoDbC_F = "DoubleClick to filter  "

            Case "ES"

                S_InfoDbC_F = "DoubleClick a filtrar  "

            Case "PO"

                S_InfoDbC_F = "DoubleClick para filtrar "

            Case "FR"

                S_InfoDbC_F = "DoubleClick pour filtrer  "

            Case Else

                S_InfoDbC_F = "DoubleClick Per filtrare   "

        End Select

    End Function

    ''' <summary>
    ''' Ctrl+N hint for registering an exchange difference. For example, "FR" returns "&lt;Ctrl&gt;
    ''' + N pour inscrire échange Différence ".
    ''' </summary>
    Public Function S_InfoCtrlN_ExcDiff() As String

        On Error Resume Next

        S_InfoCtrlN_ExcDiff = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlN_ExcDiff = "<Ctrl> + N to enter Exchange Difference "

            Case "ES"

                S_InfoCtrlN_ExcDiff = "<Ctrl> + N para Registre Diferencia de Cambio "

            Case "PO"

                S_InfoCtrlN_ExcDiff = "<Ctrl> + N para registrar o Exchange Difference "

            Case "FR"

                S_InfoCtrlN_ExcDiff = "<Ctrl> + N pour inscrire échange Différence "

            Case Else

                S_InfoCtrlN_ExcDiff = "<Ctrl> + N per Registrare Differenza Cambio  "

        End Select

    End Function

    ''' <summary>
    ''' Ctrl+G hint. The branches are worded independently rather than word for word, so any
    ''' comparison against a returned string must use the exact literal of the active language's
    ''' branch.
    ''' </summary>
    Public Function S_InfoCtrlG_EnterAmount() As String

        On Error Resume Next

        S_InfoCtrlG_EnterAmount = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlG_EnterAmount = "<Ctrl> + G to enter a diversion to another account "

            Case "ES"

                S_InfoCtrlG_EnterAmount = "<Ctrl> + Enter G para el registro de una transferencia "

            Case "PO"

                S_InfoCtrlG_EnterAmount = "<Ctrl> + Enter G para registo de uma transmissão "

            Case "FR"

                S_InfoCtrlG_EnterAmount = "<Ctrl> + Entrée G pour l'enregistrement d'un transfert "

            Case Else

                S_InfoCtrlG_EnterAmount = "<Ctrl> + G per Inserire registrazione di storno   "

        End Select

    End Function

    ''' <summary>
    ''' Ctrl+P hint for printing the cover. S_InfoCtrlP_AmendPrj uses the same "&lt;Ctrl&gt; + P"
    ''' prefix. Here the English, Spanish and Italian literals have no trailing space, while the
    ''' Portuguese and French ones end with one.
    ''' </summary>
    Public Function S_InfoCtrlPStampaCover() As String

        On Error Resume Next

        S_InfoCtrlPStampaCover = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlPStampaCover = "<Ctrl> + P - Print the cover"

            Case "ES"

                S_InfoCtrlPStampaCover = "<Ctrl> + P - Cover"

            Case "PO"

                S_InfoCtrlPStampaCover = "<Ctrl> + P - Cover "

            Case "FR"

                S_InfoCtrlPStampaCover = "<Ctrl> + P - Cover "

            Case Else

                S_InfoCtrlPStampaCover = "<Ctrl> + P - Stampa cover"

        End Select

    End Function

    ''' <summary>
    ''' Ctrl+H hint for entering a record that closes the balance.
    ''' </summary>
    Public Function S_InfoCtrlH_EnterB() As String

        On Error Resume Next

        S_InfoCtrlH_EnterB = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlH_EnterB = "<Ctrl> + H to enter a new record in BK and closing balance "

            Case "ES"

                S_InfoCtrlH_EnterB = "<Ctrl> + H para entrar en un nuevo récord en la PN y el cierre de balance "

            Case "PO"

                S_InfoCtrlH_EnterB = "<Ctrl> + H para introduzir um novo recorde em BK e fechar o equilíbrio "

            Case "FR"

                S_InfoCtrlH_EnterB = "<Ctrl> + H pour saisir un nouveau record dans BK et fermer l'équilibre "

            Case Else

                S_InfoCtrlH_EnterB = "<Ctrl> + H per Inserire registrazione di chiusura del saldo "

        End Select

    End Function

    Public Function S_InfoCtrlI_EnterRecord() As String

        On Error Resume Next

        S_InfoCtrlI_EnterRecord = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlI_EnterRecord = "<Ctrl> + I enter new record (Uses same date and debit or credit) "

            Case "ES"

                S_InfoCtrlI_EnterRecord = "<Ctrl> + I para insertar la nueva grabación (Utilice la misma fecha y el mismo signo) "

            Case "PO"

                S_InfoCtrlI_EnterRecord = "<Ctrl> + I para inserir uma nova gravação (Utilize a mesma data eo mesmo sinal)  "

            Case "FR"

                S_InfoCtrlI_EnterRecord = "<Ctrl> + I pour insérer le nouvel enregistrement (Utilisez la même date et le même signe) "

            Case Else

                S_InfoCtrlI_EnterRecord = "<Ctrl> + I per inserire nuova registrazione (Usa la stessa data e lo stesso segno) "

        End Select

    End Function
    ''' <summary>
    ''' Ctrl+J hint for diverting an amount.
    ''' </summary>
    Public Function S_InfoCtrlJ_DivAmount() As String

        On Error Resume Next

        S_InfoCtrlJ_DivAmount = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlJ_DivAmount = "<Ctrl> + J to divert the amount to other project "

            Case "ES"

                S_InfoCtrlJ_DivAmount = "<Ctrl> + J para ingresar G / cuenta "

            Case "PO"

                S_InfoCtrlJ_DivAmount = "<Ctrl> + J para entrar G / conta "

            Case "FR"

                S_InfoCtrlJ_DivAmount = "<Ctrl> + J pour entrer G / compte "

            Case Else

                S_InfoCtrlJ_DivAmount = "<Ctrl> + J per Inserire G/conto "

        End Select

    End Function

    ''' <summary>
    ''' Ctrl+L hint for diverting a balance, built the same way as the Ctrl+J hint above.
    ''' </summary>
    Public Function S_InfoCtrlL_DivBalance() As String

        On Error Resume Next

        S_InfoCtrlL_DivBalance = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlL_DivBalance = "<Ctrl> + L to divert the balance to other project "

            Case "ES"

                S_InfoCtrlL_DivBalance = "<Ctrl> + L para entrar G / Cuenta de la balanza "

            Case "PO"

                S_InfoCtrlL_DivBalance = "<Ctrl> + L para entrar G / conta do equilíbrio "

            Case "FR"

                S_InfoCtrlL_DivBalance = "<Ctrl> + L pour entrer G / compte de l'équilibre "

            Case Else

                S_InfoCtrlL_DivBalance = "<Ctrl> + L per Inserire G/Conto del saldo "

        End Select

    End Function

    ''' <summary>
    ''' Ctrl+M hint for moving a block of records to another account or project.
    ''' </summary>
    Public Function S_InfoCtrlM_MoveRcd() As String

        On Error Resume Next

        S_InfoCtrlM_MoveRcd = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlM_MoveRcd = "<Ctrl> + M to move block of records to other account or project "

            Case "ES"

                S_InfoCtrlM_MoveRcd = "<Ctrl> + M Mover a grupos de registros a otra cuenta o proyecto "

            Case "PO"

                S_InfoCtrlM_MoveRcd = "<Ctrl> + M Mover para grupos de registros para outra conta ou projeto "

            Case "FR"

                S_InfoCtrlM_MoveRcd = "<Ctrl> + M Déplacer vers des groupes d'enregistrements à un autre compte ou d'un projet "

            Case Else

                S_InfoCtrlM_MoveRcd = "<Ctrl> + M per Muovere gruppi di registrazioni verso un altro conto o progetto "

        End Select

    End Function

    ''' <summary>
    ''' The second Ctrl+B hint, about moving blocks of records with a badge. It shares its prefix
    ''' with S_InfoCtrlB_UnChecked, so only the words after the key tell the two hints apart on
    ''' screen.
    ''' </summary>
    Public Function S_InfoCtrlB_MoveRcd() As String

        On Error Resume Next

        S_InfoCtrlB_MoveRcd = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlB_MoveRcd = "<Ctrl> + B using Badge to move block of records  "

            Case "ES"

                S_InfoCtrlB_MoveRcd = "<Ctrl> + B Usar Badge para over a grupos de registros  "

            Case "PO"

                S_InfoCtrlB_MoveRcd = "<Ctrl> + B Mover BADGE para grupos de registros  "

            Case "FR"

                S_InfoCtrlB_MoveRcd = "<Ctrl> + B Badge Déplacer vers des groupes d'enregistrements  "

            Case Else

                S_InfoCtrlB_MoveRcd = "<Ctrl> + B Usare il Badge per muovere gruppi di registrazioni  "

        End Select

    End Function

    ''' <summary>
    ''' Ctrl+P hint for amending the reporting project. It shares the key prefix with
    ''' S_InfoCtrlPStampaCover, so callers choose between the two hints by calling the right
    ''' function.
    ''' </summary>
    Public Function S_InfoCtrlP_AmendPrj() As String

        On Error Resume Next

        S_InfoCtrlP_AmendPrj = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlP_AmendPrj = "<Ctrl> + P to amend reporting project "

            Case "ES"

                S_InfoCtrlP_AmendPrj = "<Ctrl> + P para  Cambio proyecto por la presentación de informes "

            Case "PO"

                S_InfoCtrlP_AmendPrj = "<Ctrl> + P para  Mudança projeto de relatórios "

            Case "FR"

                S_InfoCtrlP_AmendPrj = "<Ctrl> + P pour le changement de projet "

            Case Else

                S_InfoCtrlP_AmendPrj = "<Ctrl> + P per Cambiare il progetto di rendicontazione "

        End Select

    End Function

    ''' <summary>
    ''' Ctrl+R hint for removing all filters.
    ''' </summary>
    Public Function S_InfoCtrlR_RemFilters() As String

        On Error Resume Next

        S_InfoCtrlR_RemFilters = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlR_RemFilters = "<Ctrl> + R to remove filters "

            Case "ES"

                S_InfoCtrlR_RemFilters = "<Ctrl> + R para Borrar todos los filtros "

            Case "PO"

                S_InfoCtrlR_RemFilters = "<Ctrl> + R para Remover todos os filtros "

            Case "FR"

                S_InfoCtrlR_RemFilters = "<Ctrl> + R pour Supprimer tous les filtres "

            Case Else

                S_InfoCtrlR_RemFilters = "<Ctrl> + R per Rimuovere tutti i filtri "

        End Select

    End Function

    ''' <summary>
    ''' Ctrl+V hint for setting the currency to euro. The € character is part of each literal, so
    ''' the source file's encoding must preserve it or the returned text changes.
    ''' </summary>
    Public Function S_InfoCtrlV_AmendToEuro() As String

        On Error Resume Next

        S_InfoCtrlV_AmendToEuro = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_InfoCtrlV_AmendToEuro = "<Ctrl> + V to modify currency to  €  "

            Case "ES"

                S_InfoCtrlV_AmendToEuro = "<Ctrl> + V configurar Moneda € "

            Case "PO"

                S_InfoCtrlV_AmendToEuro = "<Ctrl> + V para definir Moeda € "

            Case "FR"

                S_InfoCtrlV_AmendToEuro = "<Ctrl> + V pour définir la devise € "

            Case Else

                S_InfoCtrlV_AmendToEuro = "<Ctrl> + V per Impostare la valuta  €  "

        End Select

    End Function
    ''' <summary>
    ''' Reminder to check scheduled bills. Every branch except English ends on a preposition
    ''' followed by a space, so the returned text reads as a complete sentence only when further
    ''' text is appended after it.
    ''' </summary>
    Public Function S_Info_Remind() As String

        On Error Resume Next

        S_Info_Remind = ""

        Select Case Id_LinguaClient


            Case "EN"

                S_Info_Remind = "You need control scheduled bills "

            Case "ES"

                S_Info_Remind = "Recuerde revisar el calendario de "


            Case "PO"

                S_Info_Remind = "Lembre-se de verificar o calendário de "

            Case "FR"

                S_Info_Remind = "Pensez à vérifier le calendrier des "

            Case Else

                S_Info_Remind = "Ricordati di controllare lo scadenziario di  "

        End Select

    End Function

    ''' <summary>
    ''' Message stating that there are no invoices to present. Unlike the reminder above, each
    ''' branch returns a complete sentence.
    ''' </summary>
    Public Function S_Info_NoInvoices() As String

        On Error Resume Next

        S_Info_NoInvoices = ""

        Select Case Id_LinguaClient


            Case "EN"

                S_Info_NoInvoices = "No innvoices are duty!!! "

            Case "ES"

                S_Info_NoInvoices = "Ninguna cuenta que se presentará !!! "


            Case "PO"

                S_Info_NoInvoices = "No projeto de lei a ser apresentado !!! "

            Case "FR"

                S_Info_NoInvoices = "Aucun projet de loi qui sera présenté !!! "

            Case Else

                S_Info_NoInvoices = "Nessuna Fattura da presentare!!! "
        End Select

    End Function
    ''' <summary>
    ''' Refusal message for removing a donor when the chosen code is not a donor.
    ''' </summary>
    Public Function S_Don_Canc_NotAllowed() As String

        On Error Resume Next

        S_Don_Canc_NotAllowed = ""

        Select Case Id_LinguaClient

            Case "EN"

                ' vbCrLf splits the message over two lines, with the explanation first and the
                ' refusal second. The underscore continues the statement across source lines, so
                ' both parts are concatenated and assigned in a single step.
                S_Don_Canc_NotAllowed = "The code you have choosen is not a Donor and you decided to remove a Donor " & vbCrLf & _
                    "You are not enabled to do "

            Case "ES"

                S_Don_Canc_NotAllowed = "El código elegido no es un donante y quiere eliminar los donantes.  " & vbCrLf & _
                    "Operación no permitida !!!! "

            Case "PO"

                S_Don_Canc_NotAllowed = "O código escolhido não é um doador e você quer eliminar o doADODB.  " & vbCrLf & _
                     "Operação não permitida !!!! "

            Case "FR"

                S_Don_Canc_NotAllowed = "Le code choisi est pas un donneur et que vous voulez éliminer les bailleurs de fonds. " & vbCrLf & _
                    "Opération non autorisée !!!!  "

            Case Else

                S_Don_Canc_NotAllowed = "Il codice scelto non è di un donatore e si vogliono eliminare dei donatori. " & vbCrLf & _
                    "Operazione non consentita!!!! "


        End Select

    End Function

    ''' <summary>
    ''' Message that a branch office already exists. For example, "EN" returns "Branch already
    ''' exists!!! ".
    ''' </summary>
    Public Function S_Sede_EsisteGia() As String

        On Error Resume Next

        S_Sede_EsisteGia = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_Sede_EsisteGia = "Branch already exists!!! "

            Case "ES"

                S_Sede_EsisteGia = "Oficina ya instalado !! "

            Case "PO"

                S_Sede_EsisteGia = "Office já instalada !! "


            Case "FR"

                S_Sede_EsisteGia = "Bureau déjà installé !! "

            Case Else

                S_Sede_EsisteGia = "Sede già inserita !! "

        End Select

    End Function

    ''' <summary>
    ''' Message that the value is already used in the database and the operation cannot continue.
    ''' </summary>
    Public Function S_DatoUsato() As String

        On Error Resume Next

        S_DatoUsato = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_DatoUsato = "The value is used in DataBase, you may not proceed!!!!!! "

            Case "ES"

                S_DatoUsato = "Como ya se utiliza en DataBase !!!! No se puede ir ............ "

            Case "PO"

                S_DatoUsato = "Como já utilizado na DataBase !!!! Você não pode ir ............ "

            Case "FR"

                S_DatoUsato = "Comme déjà utilisé en DataBase !!!! Vous ne pouvez pas aller ........ .. "

            Case Else

                S_DatoUsato = "Dato già utilizzato nel Database!!!! Non è possibile proseguire.......... "

        End Select

    End Function

    ''' <summary>
    ''' Message refusing to save because accounts are not linked to their classification. The
    ''' English branch speaks of budget lines not connected to the main chart of accounts, and the
    ''' other branches speak of a missing account classification.
    ''' </summary>
    Public Function S_MancaPdC() As String

        On Error Resume Next

        S_MancaPdC = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_MancaPdC = "Budget lines is/are non connected to Main Chart of Account, save is not allowed!!!!! "

            Case "ES"

                S_MancaPdC = "Falta clasificaciones de cuentas, no se puede salvar "

            Case "PO"

                S_MancaPdC = "Houve classificações carregados de contas, você não pode salvar "

            Case "FR"

                S_MancaPdC = "Manque de comptes, vous ne pouvez pas enregistrer "

            Case Else

                S_MancaPdC = "Non è stata caricata la classificazione dei conti, non è possibile salvare!!!!! "

        End Select

    End Function

    ''' <summary>
    ''' Message for a duplicate key, asking the user to enter a different number.
    ''' </summary>
    Public Function S_KeyDoubled() As String

        On Error Resume Next

        S_KeyDoubled = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_KeyDoubled = "Key is doubled, please replace Number!!! "

            Case "ES"

                S_KeyDoubled = "Clave duplicada! Vuelva a colocar el número "

            Case "PO"

                S_KeyDoubled = "Chave duplicada! Substituir o número "

            Case "FR"

                S_KeyDoubled = "Dupliquer compte! Remplacer le nombre  "

            Case Else

                S_KeyDoubled = "Chiave duplicata ! Sostituire il Numero "

        End Select

    End Function

    ''' <summary>
    ''' Message that the chosen account cannot be used.
    ''' </summary>
    Public Function S_WrongAccount() As String

        On Error Resume Next

        S_WrongAccount = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_WrongAccount = "You cannot use this Account!!! "

            Case "ES"

                S_WrongAccount = "No se puede entrar en esta cuenta !!! "

            Case "PO"

                S_WrongAccount = "Você não pode entrar nessa conta !!! "

            Case "FR"

                S_WrongAccount = "Vous ne pouvez pas entrer dans ce compte !!! "

            Case Else

                S_WrongAccount = "Non è possibile inserire questo conto!!! "

        End Select

    End Function

    ''' <summary>
    ''' Message for a wrong selection.
    ''' </summary>
    Public Function S_WrongSelectio() As String

        On Error Resume Next

        S_WrongSelectio = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_WrongSelectio = "Wrong selection!!! "

            Case "ES"

                S_WrongSelectio = "Error en la selección  !!! "

            Case "PO"

                S_WrongSelectio = "Seleção erro !!! "

            Case "FR"

                S_WrongSelectio = "Erreur de Sélection !!! "

            Case Else

                S_WrongSelectio = "Errore selezione!!! "

        End Select

    End Function

    ''' <summary>
    ''' Message warning that the entered data are wrong.
    ''' </summary>
    Public Function S_WrongData() As String

        On Error Resume Next

        S_WrongData = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_WrongData = "Wrong Data, pay attention please!! "

            Case "ES"

                S_WrongData = "Datos incorrectos, cuidado !!!! "

            Case "PO"

                S_WrongData = "Dados incorretos, cuidado !!!! "

            Case "FR"

                S_WrongData = "Des données incorrectes, attention !!!! "

            Case Else

                S_WrongData = "Dati Errati, fai attenzione!!!! "

        End Select

    End Function

    ''' <summary>
    ''' Message for an error in the expenditure detail.
    ''' </summary>
    Public Function S_WrongExp() As String

        On Error Resume Next

        S_WrongExp = ""

        Select Case Id_LinguaClient

            Case "EN"

                S_WrongExp = "Check expenditures, there is an error!!!! "

            Case "ES"

                S_WrongExp = "Error en detalle los costos !!!! "

            Case "PO"

                S_WrongExp = "Erro em detalhe os custos !!!! "

            Case "FR"

                S_WrongExp = "Erreur en détail les coûts !!!! "

            Case Else

                S_WrongExp = "Errore nel dettaglio delle spese!!!! "
        End Select

    End Function
    ''' <summary>
    ''' Message that no budget revision exists and that its date must be entered first. As in every
    ''' function here, an unlisted language code returns the Italian text.
    ''' </summary>
    Public Function S_WrongDateAmend() As String

        On Error Resume Next

        S_WrongDateAmend = ""

        Select Case Id_LinguaClient


            Case "EN"

                S_WrongDateAmend = "Amendment is missing, please enter date!!!! "

            Case "ES"

                S_WrongDateAmend = "No hay una revisión del Presupuesto, Enter fecha de revisión !!! "

            Case "PO"

                S_WrongDateAmend = "Não há nenhuma revisão do Orçamento, Enter data de revisão !!! "

            Case "FR"

                S_WrongDateAmend = "Il n'y a pas de révision du Budget, Entrez la date de révision !!! "

            Case Else

                S_WrongDateAmend = "Non esiste la revisione di Budget, Inserire prima la data di revisione!!! "

        End Select

    End Function
End Module
