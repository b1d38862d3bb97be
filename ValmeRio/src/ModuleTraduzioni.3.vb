' Supplies the localized text for grid shortcut hints (Ctrl plus a letter, double-click) and for
' the yes/no prompts around flagging, selecting and filtering rows. Every function uses the same
' pattern. It reads the shared client language code Id_LinguaClient and returns a fixed literal
' for "EN", "ES", "PO" or "FR". For any other code it falls past End Select to the Italian
' literal, which acts as the default. The functions keep no state and can be called in any order,
' because each result depends only on Id_LinguaClient at the moment of the call. There is no
' shared lookup table, so adding a language means adding a Case to every function.
Imports System.Data.OleDb
Partial Module ModuleTraduzioni

#Region "Info-Ctrl-"
    ''' <summary>
    ''' Returns the Ctrl+S hint. For example, with Id_LinguaClient = "ES" the matching Case returns
    ''' "&lt;Ctrl&gt; + S para Sí " and the Italian line is never reached. A code such as "DE"
    ''' matches no Case and gets the Italian text.
    ''' </summary>
    Function S_InfoCtrlS_EnterFlag() As String
        ' On Error Resume Next stops an error inside the function from reaching the caller; every
        ' function in this region repeats the same guard.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + S to enter Flag "
            Case "ES"
                Return "<Ctrl> + S para Sí "
            Case "PO"
                Return "<Ctrl> + S para Sim "
            Case "FR"
                Return "<Ctrl> + S pour oui "

        End Select
        ' This line runs only when no Case has returned, which makes the Italian text the fallback
        ' for unrecognised codes. The trailing spaces are part of the returned value.
        Return "<Ctrl> + S per Spuntare  "
    End Function
    ''' <summary>
    ''' Ctrl+D delete hint, using the same lookup. Here the Italian fallback carries more trailing
    ''' spaces than the other languages, which matters anywhere the text is measured or joined.
    ''' </summary>
    Function S_InfoCtrlD_Delete() As String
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
        End Select
        Return "<Ctrl> + D Per cancellare   "
    End Function

    ''' <summary>
    ''' A confirmation question before flagging every row, not a key hint, so it contains no
    ''' shortcut name in any language.
    ''' </summary>
    Function S_InfoCtrl_FlagtAll() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Flag all rows? "
            Case "ES"
                Return "Marcar todas las filas? "
            Case "PO"
                Return "Marcar todas as linhas ?"
            Case "FR"
                Return "Marquer toutes les lignes ? "
        End Select
        Return "Spuntare tutte le righe ?"
    End Function

    ''' <summary>
    ''' Ctrl+Z hint for flagging all rows.
    ''' </summary>
    Function S_InfoCtrlZ_FlagtAll() As String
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
        End Select
        Return "<Ctrl> + Z per spuntare tutte le righe "
    End Function

    ''' <summary>
    ''' Differs from S_InfoCtrlZ_FlagtAll only in the Italian fallback, which speaks of selecting
    ''' rather than flagging. The four other languages return identical text, so a change meant for
    ''' both must be made in both functions.
    ''' </summary>
    Function S_InfoCtrlZZ_FlagtAll() As String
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
        End Select
        Return "<Ctrl> + Z per SELEZIONARE tutte le righe "
    End Function

    ''' <summary>
    ''' Ctrl+A hint for flagging the rows whose balance is non-zero. It pairs with
    ''' S_InfoCtrlK_FlagZero, and both keep the comparison operator as literal text in every
    ''' language.
    ''' </summary>
    Function S_InfoCtrlA_FlagtAll() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + A to Flag all rows Balance <>0"
            Case "ES"
                Return "<Ctrl> + A para marcar todas las filas Saldo <>0"
            Case "PO"
                Return "<Ctrl> + A para marcar todas as linhas Saldo <>0"
            Case "FR"
                Return "<Ctrl> + A pour marquer toutes les lignes <>0 "
        End Select
        Return "<Ctrl> + A per spuntare tutte le righe Saldo <>0 "
    End Function
    ''' <summary>
    ''' Ctrl+K counterpart of S_InfoCtrlA_FlagtAll, for rows whose balance is zero.
    ''' </summary>
    Function S_InfoCtrlK_FlagZero() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + K to Flag all rows Balance =0"
            Case "ES"
                Return "<Ctrl> + K para marcar todas las filas Saldo =0"
            Case "PO"
                Return "<Ctrl> + K para marcar todas as linhas Saldo =0"
            Case "FR"
                Return "<Ctrl> + K pour marquer toutes les lignes =0 "
        End Select
        Return "<Ctrl> + K per spuntare tutte le righe Saldo =0 "
    End Function

    ''' <summary>
    ''' Another all-rows flag question, worded separately from S_InfoCtrl_FlagtAll; editing one does
    ''' not change the other.
    ''' </summary>
    Function S_Ask_FlagAll() As String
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
        End Select
        Return "Vuoi spuntare tutte le righe ?"
    End Function
    ''' <summary>
    ''' Asks about selecting rather than flagging all rows. Outside English and Italian, the texts
    ''' ask only about "all rows" without a verb.
    ''' </summary>
    Function S_Ask_SelectAll() As String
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
        End Select
        Return "Vuoi selezionare tutte le righe ?"
    End Function
    ''' <summary>
    ''' A prompt offering to verify the loaded records and flag them automatically. The Italian
    ''' fallback names the loaded movements explicitly.
    ''' </summary>
    Function S_Ask_ChechAndFlag() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Would you like verify and enter check automatically?"
            Case "ES"
                Return "Te gustaría Verificar y entrar compruebe automáticamente?"
            Case "PO"
                Return "Você gostaria de Verificar e entrar Verificar automaticamente?"
            Case "FR"
                Return "Voulez-vous vérifier et entrer vérifier automatiquement?"
        End Select
        Return "Verifico i movimenti caricati e li spunto automaticamente?"
    End Function

    ''' <summary>
    ''' The inverse of S_Ask_FlagAll: a question before removing the flag from every row.
    ''' </summary>
    Function S_Ask_UnFlagtAll() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Remove Flag in all rows ?"
            Case "ES"
                Return "Quite la marca de todas las filas ?"
            Case "PO"
                Return "Retire a marca de Verificação em todas as linhas ? "
            Case "FR"
                Return "Retirez la coche dans tous les mouvements ?"
        End Select
        Return "Vuoi togliere la spunta a tutte le righe ?"
    End Function

    ''' <summary>
    ''' A question asked before clearing all filters.
    ''' </summary>
    Function S_AskAzzero() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I remove all filters?"
            Case "ES"
                Return "¿Debo eliminar todos los filtros?"
            Case "PO"
                Return "Devo remover todos os filtros? "
            Case "FR"
                ' ChrW(&HA0) inserts a no-break space before the question mark, following French
                ' punctuation spacing, so the mark cannot wrap onto its own line. With "FR" the
                ' result is the words, that space, then "?".
                Return "Dois-je supprimer tous les filtres" & ChrW(&HA0) & "?"
        End Select
        Return "Vuoi eliminare tutti i filtri ?"
    End Function
    ''' <summary>
    ''' Ctrl+X hint for removing the flag from all rows.
    ''' </summary>
    Function S_InfoCtrlX_UnFlagAll() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + X to remove Flag from  all  rows "
            Case "ES"
                Return "<Ctrl> + X Quite la marca de Verificación en todos los movimientos "
            Case "PO"
                Return "<Ctrl> + X Retire a marca de Verificação em todos os movimentos "
            Case "FR"
                Return "<Ctrl> + X Retirez la coche dans tous les mouvements "
        End Select
        Return "<Ctrl> + X per Annullare la spunta a tutti i movimenti "
    End Function

    ''' <summary>
    ''' A variant of S_InfoCtrlX_UnFlagAll whose English and Italian texts speak of deselecting. The
    ''' Spanish, Portuguese and French texts match that function word for word.
    ''' </summary>
    Function S_InfoCtrlXX_UnFlagAll() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + X to Unselect  all  rows "
            Case "ES"
                Return "<Ctrl> + X Quite la marca de Verificación en todos los movimientos "
            Case "PO"
                Return "<Ctrl> + X Retire a marca de Verificação em todos os movimentos "
            Case "FR"
                Return "<Ctrl> + X Retirez la coche dans tous les mouvements "
        End Select
        Return "<Ctrl> + X per Deselezionare tutte le righe "
    End Function
    ''' <summary>
    ''' Ctrl+A hint for showing checked records. The same key appears in S_InfoCtrlA_FlagtAll with a
    ''' different meaning, so the text shown depends on which function the caller picks. The "PO"
    ''' text writes &lt;CTRL&gt; in capitals.
    ''' </summary>
    Function S_InfoCtrlA_Checked() As String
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
        End Select
        Return "<Ctrl> + A Movimenti spuntati   "
    End Function

    ''' <summary>
    ''' Ctrl+B hint for showing records that are not checked; it forms a set with the Ctrl+A and
    ''' Ctrl+E hints around it.
    ''' </summary>
    Function S_InfoCtrlB_UnChecked() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + B Un-Checked Records "
            Case "ES"
                Return "<Ctrl> + B Movimientos no surgieron "
            Case "PO"
                Return "<CTRL> + B Movimentos não surgiram "
            Case "FR"
                Return "<Ctrl> + B Mouvements pas surgi "
        End Select
        Return "<Ctrl> + B Movimenti non spuntati   "
    End Function
    ''' <summary>
    ''' Ctrl+E hint for showing all records, completing the checked / unchecked / all set.
    ''' </summary>
    Function S_InfoCtrlE_All() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + E All Records "
            Case "ES"
                Return "<Ctrl> + E Todos los movimientos "
            Case "PO"
                Return "<Ctrl> + E todos os movimentos "
            Case "FR"
                Return "<Ctrl> + E Tous les mouvements "
        End Select
        Return "<Ctrl> + E Tutti i movimenti   "
    End Function

    ''' <summary>
    ''' Hint that a double-click opens the record for modification.
    ''' </summary>
    Function S_Info_DblClick() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "DoubleClick to modify  record  "
            Case "ES"
                Return "DoubleClick para corregir "
            Case "PO"
                Return "DoubleClick para corrigir "
            Case "FR"
                Return "DoubleClick pour corriger "
        End Select
        Return "DoubleClick per correggere   "
    End Function

    ''' <summary>
    ''' Ctrl+F hint for filtering by project.
    ''' </summary>
    Function S_InfoCtrlF_Project() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + F to filter by project "
            Case "ES"
                Return "<Ctrl> + F a filtrar proyecto "
            Case "PO"
                Return "<Ctrl> + F para filtrar por projeto "
            Case "FR"
                Return "<Ctrl> + F pour filtrer par projet "
        End Select
        Return "<Ctrl> + F Per filtrare per progetto  "
    End Function

    ''' <summary>
    ''' Hint that a double-click applies a filter. The Italian fallback ends with three trailing
    ''' spaces.
    ''' </summary>
    Function S_InfoDbC_F() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "DoubleClick to filter  "
            Case "ES"
                Return "DoubleClick a filtrar  "
            Case "PO"
                Return "DoubleClick para filtrar "
            Case "FR"
                Return "DoubleClick pour filtrer  "
        End Select
        Return "DoubleClick Per filtrare   "
    End Function

    ''' <summary>
    ''' Ctrl+N hint for entering an exchange difference.
    ''' </summary>
    Function S_InfoCtrlN_ExcDiff() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + N to enter Exchange Difference "
            Case "ES"
                Return "<Ctrl> + N para Registre Diferencia de Cambio "
            Case "PO"
                Return "<Ctrl> + N para registrar o Exchange Difference "
            Case "FR"
                Return "<Ctrl> + N pour inscrire échange Différence "
        End Select
        Return "<Ctrl> + N per Registrare Differenza Cambio  "
    End Function

    ''' <summary>
    ''' Ctrl+G hint. The Spanish, Portuguese and French texts put the word for Enter between Ctrl
    ''' and G, while English and Italian go straight from Ctrl to G.
    ''' </summary>
    Function S_InfoCtrlG_EnterAmount() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + G to enter a diversion to another account "
            Case "ES"
                Return "<Ctrl> + Enter G para el registro de una Transferencia "
            Case "PO"
                Return "<Ctrl> + Enter G para registo de uma transmissão "
            Case "FR"
                Return "<Ctrl> + Entrée G pour l'enregistrement d'un Transfert "
        End Select
        Return "<Ctrl> + G per Inserire registrazione di storno   "
    End Function
    ''' <summary>
    ''' Ctrl+P hint for printing the cover. The Spanish, Portuguese and French cases return the
    ''' short text "Cover" rather than a full phrase.
    ''' </summary>
    Function S_InfoCtrlPStampaCover() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + P - Print the cover"
            Case "ES"
                Return "<Ctrl> + P - Cover"
            Case "PO"
                Return "<Ctrl> + P - Cover "
            Case "FR"
                Return "<Ctrl> + P - Cover "

        End Select
        Return "<Ctrl> + P - Stampa cover"
    End Function
    ''' <summary>
    ''' Ctrl+H hint for entering a record that closes the balance.
    ''' </summary>
    Function S_InfoCtrlH_EnterB() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + H to enter a new record in BK and closing balance "
            Case "ES"
                Return "<Ctrl> + H para entrar en un nuevo récord en la PN y el cierre de balance "
            Case "PO"
                Return "<Ctrl> + H para introduzir um novo recorde em BK e fechar o equilíbrio "
            Case "FR"
                Return "<Ctrl> + H pour saisir un nouveau record dans BK et fermer l'équilibre "
        End Select
        Return "<Ctrl> + H per Inserire registrazione di chiusura del saldo "
    End Function
    Function S_InfoCtrlI_EnterRecord() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + I enter new record (Uses same date and debit or credit) "
            Case "ES"
                Return "<Ctrl> + I para insertar la nueva grabación (Utilice la misma fecha y el mismo signo) "
            Case "PO"
                Return "<Ctrl> + I para inserir uma nova gravação (Utilize a mesma data eo mesmo sinal)  "
            Case "FR"
                Return "<Ctrl> + I pour insérer le nouvel enregistrement (Utilisez la même date et le même signe) "
        End Select
        Return "<Ctrl> + I per inserire nuova registrazione (Usa la stessa data e lo stesso segno) "
    End Function

    ''' <summary>
    ''' Ctrl+J hint. English speaks of diverting the amount to another project, while the other
    ''' languages speak of entering a G/account record.
    ''' </summary>
    Function S_InfoCtrlJ_DivAmount() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + J to divert the amount to other project "
            Case "ES"
                Return "<Ctrl> + J para ingresar G / cuenta "
            Case "PO"
                Return "<Ctrl> + J para entrar G / conta "
            Case "FR"
                Return "<Ctrl> + J pour entrer G / compte "
        End Select
        Return "<Ctrl> + J per Inserire G/conto "
    End Function

    ''' <summary>
    ''' Ctrl+L hint, the balance counterpart of S_InfoCtrlJ_DivAmount, with the same English versus
    ''' G/account wording split.
    ''' </summary>
    Function S_InfoCtrlL_DivBalance() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + L to divert the balance to other project "
            Case "ES"
                Return "<Ctrl> + L para entrar G / Cuenta de la balanza "
            Case "PO"
                Return "<Ctrl> + L para entrar G / conta do equilíbrio "
            Case "FR"
                Return "<Ctrl> + L pour entrer G / compte de l'équilibre "
        End Select
        Return "<Ctrl> + L per Inserire G/Conto del saldo "
    End Function

    ''' <summary>
    ''' Ctrl+M hint for moving a block of records to another account or project.
    ''' </summary>
    Function S_InfoCtrlM_MoveRcd() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + M to move block of records to other account or project "
            Case "ES"
                Return "<Ctrl> + M Mover a grupos de registros a otra cuenta o proyecto "
            Case "PO"
                Return "<Ctrl> + M Mover para grupos de registros para outra conta ou projeto "
            Case "FR"
                Return "<Ctrl> + M Déplacer vers des groupes d'enregistrements à un autre compte ou d'un projet "
        End Select
        Return "<Ctrl> + M per Muovere gruppi di registrazioni verso un altro conto o progetto "
    End Function

    ''' <summary>
    ''' Ctrl+O hint for updating a block of records. The wording differs by language: report date or
    ''' field, date, or branch.
    ''' </summary>
    Function S_InfoCtrlO_MoveRcd() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return "<Ctrl> + O Update block of records, Field or Report Date "
            Case "ES"
                Return "<Ctrl> + O Mover a grupos de registros, Rada o Fecha"
            Case "PO"
                Return "<Ctrl> + O Mover para grupos de registros para Data do relatório ou Filial "
            Case "FR"
                Return "<Ctrl> + O Déplacer vers des groupes d'enregistrements,  Date du rapport ou d'un Branche "
        End Select
        ' The Italian fallback mentions only the report date and the admin office, not the field
        ' named in English.
        Return "<Ctrl> + O per cambiare  Data Report o Sede Admin "
    End Function

#End Region


End Module
