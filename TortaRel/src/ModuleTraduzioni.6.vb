' Supplies user-facing message text in the client's language. Each parameterless function reads
' Id_LinguaClient at call time and returns a fixed string for "EN", "ES", "PO" or "FR", with the
' Italian text as the fallback for any other value. The functions share no state apart from that
' read and need no call order, so any of them can be used wherever a prompt, warning or info line
' is shown. The language is checked on every call rather than cached, so a change to
' Id_LinguaClient affects the very next call.
Partial Module ModuleTraduzioni
    ''' <summary>
    ''' Returns the print-confirmation question in the client's language; this function only
    ''' supplies the wording, and the caller decides how the question is asked and what to do with
    ''' the answer.
    ''' </summary>
    Public Function S_StampaCCP() As String

        ' On Error Resume Next keeps a runtime error inside the function from being raised to the
        ' caller; every function below repeats the same guard before its Select Case.
        On Error Resume Next
        ' The code is matched exactly as written against "EN", "ES", "PO" and "FR". For example, a
        ' value of "DE" matches no Case and returns the Italian text. Under binary string
        ' comparison, "en" in lower case also falls through to Italian.
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Ahould I Print ?")
            Case "ES"
                Return ("¿Desea imprimir? ")
            Case "PO"
                Return ("Deseja imprimir? ")
            Case "FR"
                Return ("Voulez-vous imprimer? ")
            ' Italian is reached through Case Else rather than through a listed code, so it is
            ' returned for every language value the cases above do not name.
            Case Else
                Return ("Vuoi stampare?")
        End Select

    End Function
    ''' <summary>
    ''' Warns that a single record may hold only one currency. The function only supplies the text
    ''' and checks nothing, so the caller must detect the mixed currencies before showing it.
    ''' </summary>
    Public Function S_WrongCurr() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                ' The doubled space and the trailing space are part of the returned text. A caller
                ' that compares, trims or appends to the result will see them, as with the
                ' trailing spaces in most strings in this module.
                Return ("Wrong Currency, in the same record you  may enter only the same currency!!! ")
            Case "ES"
                Return ("Incorrecto de divisas, en el mismo registro puede entrar sólo la misma moneda !!! ")
            Case "PO"
                Return ("Moeda errado, no mesmo registro que você pode inserir apenas a mesma moeda !!! ")
            Case "FR"
                Return ("Mauvais devise, dans le même enregistrement, vous pouvez entrer seulement la même monnaie !!! ")
            Case Else
                Return ("Occorre inserire la medesima valuta! ")
        End Select

    End Function
    ''' <summary>
    ''' Tells the user that this kind of registration cannot be entered directly and has to go
    ''' through its dedicated procedure.
    ''' </summary>
    Public Function S_WarnRegNonPermessaProcedura() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("This kind of record is not allowed!!! Follow the procedure..... ")
            Case "ES"
                Return ("Este tipo de registro no está permitido !!! Siga el procedimiento ..... ")
            Case "PO"
                Return ("Este tipo de registro não é permitido !!! Siga o procedimento ..... ")
            Case "FR"
                Return ("Ce genre de dossier est pas permis !!! Suivez la procédure ..... ")
            Case Else
                Return ("Questo tipo di registrazione non è ammessa, occorre seguire la procedura apposita!!! ")
        End Select

    End Function
    ''' <summary>
    ''' Generic refusal used when the data are protected. It names no record type, so the same text
    ''' fits any blocked change.
    ''' </summary>
    Public Function S_WarnDatiProtetti() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("This action is not allowed. Data are protected!!! ")
            Case "ES"
                Return ("No se permite esta acción. Los datos están protegidos !!! ")
            Case "PO"
                Return ("Não é permitida esta acção. Os dados são protegidos !!! ")
            Case "FR"
                Return ("Cette action est pas autorisé. Les données sont protégées !!! ")
            Case Else
                Return ("Questa operazione non è consentita. I dati sono protetti!!!! ")
        End Select

    End Function
    ''' <summary>
    ''' Reports that the InforEuro exchange rate is missing. Only the Italian text calls it a rate
    ''' ("Tasso"); the other languages just name InforEuro.
    ''' </summary>
    Public Function S_WarnRateMissing() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("InforEuro is missing!!! ")
            Case "ES"
                Return ("InforEuro falta !!! ")
            Case "PO"
                Return ("InforEuro está ausente !!! ")
            Case "FR"
                Return ("InforEuro manque !!! ")
            Case Else
                Return ("Manca il Tasso InforEuro ")
        End Select

    End Function
    ''' <summary>
    ''' Reports a missing code. The Italian wording says the code does not exist, while the other
    ''' languages say it is missing.
    ''' </summary>
    Public Function S_WarnCodeMissing() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Code is missing!!! ")
            Case "ES"
                Return ("Falta el codigo!!! ")
            Case "PO"
                Return ("Código está faltando !!! ")
            Case "FR"
                Return ("Code manque !!! ")
            Case Else
                Return ("Il codice non esiste !!! ")
        End Select

    End Function
    ''' <summary>
    ''' Prompt asking which column holds the ISO currency code. It pairs with S_QSelColRate and
    ''' S_QSelColDate, which ask for the rate and date columns in the same way.
    ''' </summary>
    Public Function S_QSelColIso() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Select Column for Iso-Currency ")
            Case "ES"
                Return ("Seleccione la columna de Iso-moneda ")
            Case "PO"
                Return ("Selecione coluna para Iso-moeda ")
            Case "FR"
                Return ("Sélectionnez colonne pour Iso-devise ")
            Case Else
                Return ("Seleziona la colonna dell'IsoValuta ")
        End Select
    End Function
    ''' <summary>
    ''' Prompt asking for the exchange-rate column. Only the English text says just "Rates"; the
    ''' other languages spell out exchange rates.
    ''' </summary>
    Public Function S_QSelColRate() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Select Column for Rates ")
            Case "ES"
                Return ("Seleccionar columna de Tipo de Cambio ")
            Case "PO"
                Return ("Selecionar coluna para as taxas de câmbio ")
            Case "FR"
                Return ("Sélectionner la colonne pour les taux de change ")
            Case Else
                Return ("Seleziona la colonna del Tasso di cambio ")
        End Select
    End Function
    ''' <summary>
    ''' Prompt asking for the date column. The Italian text contains a doubled space, which is
    ''' returned unchanged.
    ''' </summary>
    Public Function S_QSelColDate() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Select Column for dates ")
            Case "ES"
                Return ("Seleccione la columna de fechas ")
            Case "PO"
                Return ("Selecione Coluna para datas ")
            Case "FR"
                Return ("Sélectionnez la colonne des dates ")
            Case Else
                Return ("Seleziona la colonna della  data ")
        End Select
    End Function
    ''' <summary>
    ''' Two-line warning joined with vbCrLf, so it shows as two lines when displayed. The limit of 5
    ''' rows per site exists only in these strings; nothing here counts rows, so a different limit
    ''' would need every language branch edited.
    ''' </summary>
    Public Function S_Warn5Righe() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("You can use only the first 5 Rows for each Country or Head Quarter!!! " & vbCrLf & "Please delete the rows exceeding 5 ")
            Case "ES"
                Return ("Puede utilizar sólo las primeras 5 filas para cada país o Head Quarter !!!  " & vbCrLf & " Por favor, borrar las filas superior a 5  ")
            Case "PO"
                Return ("Você pode usar somente os primeiros 5 linhas para cada país ou Head Quarter !!!  " & vbCrLf & " Por favor, excluir as linhas superior a 5  ")
            Case "FR"
                Return ("Vous ne pouvez utiliser que les 5 premières lignes pour chaque pays ou Head Quarter !!!  " & vbCrLf & " S'il vous plaît supprimer les rangées supérieure à 5  ")
            Case Else
                ' The Italian text speaks only of each site ("sede"), while the other languages
                ' say each country or head quarter.
                Return ("Puoi caricare solo 5 Righe per ogni sede  " & vbCrLf & "Cancella le righe in eccesso!!!! ")
        End Select
    End Function
    ''' <summary>
    ''' Asks which kind of export to run. The three listed choices are income, DS only and DS
    ''' excluded, and the Spanish and Portuguese texts write DS as SAD. The choices are put on a
    ''' second line after vbCrLf.
    ''' </summary>
    Public Function S_QScegliTipoExport() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Select kind of data you would export!  " & vbCrLf & "Incomes, DS Only, DS excluded!!! ")
            Case "ES"
                Return ("Seleccione el tipo de datos que le exportar!  " & vbCrLf & " Ingresos, SAD Sólo, SAD excluidos !!! ")
            Case "PO"
                Return ("Escolha um tipo de dados que você iria exportar!  " & vbCrLf & " Rendas, SAD Só, SAD excluídos !!! ")
            Case "FR"
                Return ("Sélectionnez le type de données que vous souhaitez exporter!  " & vbCrLf & " revenus, DS Seulement, DS exclues !!! ")
            Case Else
                Return ("Scegli che tipo di esportazione vuoi fare! " & vbCrLf & "Incassi, Solo Sad, Escluso i SAD. ")
        End Select
    End Function
    ''' <summary>
    ''' Prompt asking the user to pick a year. Only the Italian text ends with exclamation marks.
    ''' </summary>
    Public Function S_ScegliAnno() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Select Year ")
            Case "ES"
                Return ("Seleccionar año ")
            Case "PO"
                Return ("Escolha o ano ")
            Case "FR"
                Return ("Sélectionnez l'année ")
            Case Else
                Return ("Scegli l'anno!!! ")
        End Select
    End Function
    ''' <summary>
    ''' Reports that a required value is empty. Unlike the functions above it, there is no blank
    ''' line between the declaration and the On Error guard; the behaviour is the same.
    ''' </summary>
    Public Function S_MancaCampoObbl() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Value is missing ")
            Case "ES"
                Return ("Falta valore")
            Case "PO"
                Return ("Falta campo obrigatório ")
            Case "FR"
                Return ("Champ obligatoire manquant ")
            Case Else
                Return ("Manca Campo bbligatorio  ")
        End Select
    End Function
    ''' <summary>
    ''' Caption or info text for recording a cash compensation. It is worded as a title, not as a
    ''' question or a warning.
    ''' </summary>
    Public Function S_InfoCompensazioneCash() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Registration of Cash Compensation ")
            Case "ES"
                Return ("Registro de Compensación en Efectivo ")
            Case "PO"
                Return ("Registo de dinheiro Compensação ")
            Case "FR"
                Return ("Enregistrement de compensazion de argent ")
            Case Else
                Return ("Registrazione di Compensazione Incasso ")
        End Select
    End Function
    ''' <summary>
    ''' Duplicate check message for a tax identification number. The Italian branch names it Codice
    ''' Fiscale, and the other languages call it TIN or Tax number.
    ''' </summary>
    Public Function S_WaronCFEsiste() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("TIN Number already exists ")
            Case "ES"
                Return ("Número TIN ya existe ")
            Case "PO"
                Return ("Número TIN já existe ")
            Case "FR"
                Return ("Numéro de Tax existe déjà ")
            Case Else
                Return ("Codice Fiscale già inserito ")
        End Select

    End Function
    ''' <summary>
    ''' Duplicate check message for a VAT number, shown in Italian as Partita Iva. It is the
    ''' counterpart of S_WaronCFEsiste for the other identifier.
    ''' </summary>
    Public Function S_WaronPIVAEsiste() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("VAT Number already exists ")
            Case "ES"
                Return ("Número IVA ya existe ")
            Case "PO"
                Return ("Número IVA já existe ")
            Case "FR"
                Return ("Numéro de TVA existe déjà ")
            Case Else
                Return ("Partita Iva già inserita!!! ")
        End Select
    End Function
    ''' <summary>
    ''' Asks the user to select a row. The Italian text asks for the row to reconcile
    ''' ("conciliare"), while the other languages say only "check".
    ''' </summary>
    Public Function S_QSelRigaCheck() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Select row to check!!!! ")
            Case "ES"
                Return ("Seleccione la fila para ver !!!! ")
            Case "PO"
                Return ("Selecionar linha para verificar !!!! ")
            Case "FR"
                Return ("Sélectionnez la ligne pour vérifier !!!! ")
            Case Else
                Return ("Scegli la riga da conciliare!!!! ")
        End Select
    End Function
    ''' <summary>
    ''' Warns that only expenditures may be changed. The Italian text says these are the project's
    ''' charges ("oneri del progetto").
    ''' </summary>
    Public Function S_WornSoloOneriProg() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("You may change only the expenditures!!!! ")
            Case "ES"
                Return ("Usted puede cambiar sólo los gastos !!!! ")
            Case "PO"
                Return ("Você pode alterar somente os gastos !!!! ")
            Case "FR"
                Return ("Vous pouvez modifier uniquement les dépenses !!!! ")
            Case Else
                Return ("E' possibile correggere solo gli oneri del progetto!!!! ")
        End Select
    End Function
    ''' <summary>
    ''' Refuses direct editing of these records and points the user to the bookkeeping correction
    ''' forms instead.
    ''' </summary>
    Public Function S_WornNoCorrNGORCD() As String

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("You can not edit these records! Use bookkeeping  correction forms  ")
            Case "ES"
                Return ("No puede editar grabaciones! Utilice la corrección de la contabilidad ")
            Case "PO"
                Return ("Você não pode editar gravações! Use a correção de escrituração  ")
            Case "FR"
                Return ("Vous ne pouvez pas éditer des enregistrements! Utilisez correction de comptabilité ")
            Case Else
                Return ("Non è possibile modificare le registrazioni!  Utilizzare la correzione contabilità ")
        End Select
    End Function
    ''' <summary>
    ''' Informs that this procedure allocates only income and expense items to projects. The Italian
    ''' text uses the verb for splitting out ("ripartiti").
    ''' </summary>
    Public Function S_InfoSoloRipSpese() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("This procedure is used to divert to projects only Income and Expenses ")
            Case "ES"
                Return ("Con este procedimiento se puede desviar a los proyectos sólo Ingresos y Gastos ")
            Case "PO"
                Return ("Este procedimento pode desviar para projectos única Receitas e Despesas ")
            Case "FR"
                Return ("Cette procédure peut détourner à des projets ne Revenus et dépenses ")
            Case Else
                Return ("Con questa procedura possono essere ripartiti solo Oneri e Proventi ")
        End Select
    End Function
    ''' <summary>
    ''' Signals that a badge must be provided. The Italian text is worded as an instruction to
    ''' choose one rather than as a requirement.
    ''' </summary>
    Public Function S_WarnBadge() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Badge is requested ")
            Case "ES"
                Return ("Se solicita Badge ")
            Case "PO"
                Return ("Badge é solicitada ")
            Case "FR"
                Return ("Badge est demandé ")
            Case Else
                Return ("Scegli il Badge ")
        End Select
    End Function
    ''' <summary>
    ''' Refuses new rows and tells the user to correct the existing ones. All five branches carry
    ''' the same two-part message: no adding, amend instead.
    ''' </summary>
    Public Function S_WarnNonSiPuòAggiungere() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Add new records is not allowed, amend these are existing ")
            Case "ES"
                Return ("Añadir nuevos registros no se permite, modificar estas son existentes ")
            Case "PO"
                Return ("Adicionar novos registros não é permitido, alterar estes são existente ")
            Case "FR"
                Return ("Ajouter de nouveaux records ne sont pas autorisés, modifier ces sont existants ")
            Case Else
                Return ("Non è possibile aggiungere righe, correggi quelle esistenti! ")
        End Select
    End Function
    ''' <summary>
    ''' Refuses changes to a temporary record for a user who is not authorised. The Italian wording
    ''' does not mention authorisation and simply says the temporary record cannot be corrected.
    ''' </summary>
    Public Function S_WarnNonCorrTempPD() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("You are not authorized to modify this temporary record ")
            Case "ES"
                Return ("Usted no está autorizado a modificar este registro temporal ")
            Case "PO"
                Return ("Você não está autorizado a modificar este registro temporário ")
            Case "FR"
                Return ("Vous n'êtes pas autorisé à modifier cette fiche temporaire ")
            Case Else
                Return ("Non puoi correggere la Prina Nota Temporanea ")
        End Select
    End Function
    ''' <summary>
    ''' Refuses an action because the record was entered at a higher-level office. The Italian text
    ''' calls it a site of higher level; the other languages call it the main office.
    ''' </summary>
    Public Function S_WarnLivelloSuperiore() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Action is not allowed, Record entered by main office ")
            Case "ES"
                Return ("La acción no se permite, Record entró por la oficina principal ")
            Case "PO"
                Return ("Ação não é permitido, Record entrou pelo escritório principal ")
            Case "FR"
                Return ("Action est pas autorisé, Record entré par le bureau principal ")
            Case Else
                Return ("Attività non autorizzata, la registrazione è inserita in una sede di livello superiore ")
        End Select
    End Function
    ''' <summary>
    ''' Informational notice that the record has already been checked in bookkeeping. The spelling
    ''' "bookkepping" appears in four branches and is returned exactly as written.
    ''' </summary>
    Public Function S_InfoRcdSpuntato() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Record is checked in bookkepping !!! ")
            Case "ES"
                Return ("Registro se comprueba en bookkepping!!! ")
            Case "PO"
                Return ("Registro é verificada em bookkepping  !!! ")
            Case "FR"
                Return ("Enregistrez est cochée dans bookkepping  !!! ")
            Case Else
                Return ("Registrazione già controllata in contabilità!!!! ")
        End Select
    End Function
    ''' <summary>
    ''' Protection notice for system-generated registrations. The other languages mention both
    ''' changes and cancellations, while the Italian text mentions only modification.
    ''' </summary>
    Public Function S_WArnSyStemRecordDontTouch() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("System Registration is protected from changes and cancellations ")
            Case "ES"
                Return ("Registro del sistema está protegido de los cambios y cancelaciones ")
            Case "PO"
                Return ("Registro sistema está protegido contra alterações e cancelamentos ")
            Case "FR"
                Return ("Enregistrement du système est protégé contre les changements et annulations ")
            Case Else
                Return ("Registrazione di sistema, non è possibile modificarla ")
        End Select
    End Function
    ''' <summary>
    ''' Hint text for the Ctrl+Q shortcut that moves a registration into the committed residue
    ''' ("Residuo Impegnato"). Only the label lives here; the key handling itself is not part of
    ''' this function.
    ''' </summary>
    Public Function S_InfoCtrlQ_MoveResiduoImpegnato() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("<Ctrl> + Q to move the logging to Residue Busy ")
            Case "ES"
                Return ("<Ctrl> + Q para mover el registro hasta el residuo Ocupado ")
            Case "PO"
                Return ("<Ctrl> + Q para mover o log para Resíduo Busy ")
            Case "FR"
                Return ("<Ctrl> + Q pour passer l'enregistrement au Résidu Occupé ")
            Case Else
                Return ("<Ctrl> + Q per spostare la registrazione nel Residuo Impegnato ")
        End Select
    End Function
    ''' <summary>
    ''' Hint text for the Ctrl+Q shortcut that changes the project. The same key combination also
    ''' appears in S_InfoCtrlQ_MoveResiduoImpegnato, so the caller decides which hint applies in a
    ''' given context.
    ''' </summary>
    Public Function S_InfoCtrlQ_MoveProject() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("<Ctrl> + Q to change project")
            Case "ES"
                Return ("<Ctrl> + Q para cambiar proyecto ")
            Case "PO"
                Return ("<Ctrl> + Q para mudar Projeto ")
            Case "FR"
                Return ("<Ctrl> + Q pour changer Projet ")
            Case Else
                Return ("<Ctrl> + Q per cambiare progetto di rendicontazione ")
        End Select
    End Function
    ''' <summary>
    ''' Duplicate warning shown when the project is already present. The Italian text says it has
    ''' already been loaded ("caricato").
    ''' </summary>
    Public Function S_WarnProjExists() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Project already exists ")
            Case "ES"
                Return ("Proyecto ya existe ")
            Case "PO"
                Return ("Projeto já existe ")
            Case "FR"
                Return ("Projet existe déjà ")
            Case Else
                Return ("Progetto già caricato ")
        End Select
    End Function
    ''' <summary>
    ''' Two-line warning joined with vbCrLf: the first line reports a contract or agreement number
    ''' used more than once, and the second says the budget will not load correctly as a result.
    ''' </summary>
    Public Function S_WarnNrContrattoProgetto() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Return ("Agreement Number already entered!!! " & vbCrLf & "Budget should not be properly created!!!!! ")
            Case "ES"
                Return ("Número de Contrato ya entró !!!  " & vbCrLf & " El presupuesto no debe crearse correctamente !!!!! ")
            Case "PO"
                Return ("Número acordo já entrou !!!  " & vbCrLf & " Orçamento não deve ser criado corretamente !!!!! ")
            Case "FR"
                Return ("Nombre d'accord est déjà entré !!!  " & vbCrLf & " Budget ne doit pas être créée correctement !!!!! ")
            Case Else
                ' In Italian the first line says the number was used several times ("più volte"),
                ' and the second line states that the budget cannot be loaded correctly.
                Return ("Numero di contratto utilizzato più volte!!!!! " & vbCrLf & "Il Budget non potrà essere caricato correttamente. ")
        End Select

    End Function

End Module
