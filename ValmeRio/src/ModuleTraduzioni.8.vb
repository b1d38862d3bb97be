' Supplies user-facing warnings, prompts and labels in the client's language. Each public function
' reads the shared Id_LinguaClient value and returns a fixed string for the codes "EN", "ES", "PO"
' and "FR", and Italian text for any other value. The functions keep no state of their own and
' need no call order. Only Id_LinguaClient must hold one of the four codes before a call, or the
' Italian text comes back. Every function traps errors with On Error GoTo Errore and leaves
' through Exit Function, so a failure never raises: the caller gets whatever the return variable
' holds at that moment.
Partial Module ModuleTraduzioni

    ''' <summary>
    ''' Returns the warning about the account for received transfers; the four foreign texts ask the
    ''' user to insert that account and record its value in the Sitgen tables.
    ''' </summary>
    Public Function S_WarnAccTransfers() As String

        ' A runtime error from here on jumps to Errore; nothing is assigned to the return variable
        ' before the Return statements, so that path ends with the String default, Nothing.
        On Error GoTo Errore

        ' Each Case compares the whole Id_LinguaClient value with one code, and the first match
        ' wins; a Return leaves the function at once, so the Errore block below is reached only
        ' through the error jump.
        Select Case Id_LinguaClient
            Case "EN"
                Return "Insert Account for Transfers received  and memo the value in Sitgen Tables "
            Case "ES"
                Return "Inserte cuenta para Transferencias recibidas y nota el valor en los cuadros Sitgen "
            Case "PO"
                Return "Insira conta para Transferências recebidas e memo o valor nas Tabelas Sitgen "
            Case "FR"
                Return "Insérez compte pour les Transferts reçus et mémo de la valeur dans les tableaux Sitgen "
            ' Any value that matches none of the four codes, for example "IT" or "en", lands here
            ' and gets the Italian sentence.
            Case Else
                Return "Non è stato caricato il conto di sistema per le valute disponibili "
        End Select


' Reached only after an error; Exit Function returns with no value set, so the caller receives
' Nothing rather than a message.
Errore:
        Exit Function
        Resume Next
    End Function


    ''' <summary>
    ''' Same pattern as S_WarnAccTransfers, for the account of local charges; the Italian fallback
    ''' names the local charges of the staff.
    ''' </summary>
    Public Function S_WarnAccMissing() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Insert Account for The Local Charges  and memo the value in Sitgen Tables "
            Case "ES"
                Return "Inserte cuenta para cargos locales y nota el valor en los cuadros Sitgen "
            Case "PO"
                Return "Insira conta para tarifas locais e memo o valor nas Tabelas Sitgen "
            Case "FR"
                Return "Insérez compte des taxes locales et mémo de la valeur dans les tableaux Sitgen "
            ' Default branch for every code other than the four above.
            Case Else
                Return "Non è stato caricato il conto di sistema per gli oneri locali dello staff "
        End Select


Errore:
        Exit Function
        Resume Next
    End Function


    ''' <summary>
    ''' Warning about the account for NGO credits from projects. Its texts mirror
    ''' S_WarnAccDebitsToNgo, which covers the opposite direction, debits from projects to the NGO.
    ''' </summary>
    Public Function S_WarnAccNgosCredits() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Insert Account for NGOs Credits from projects  and memo the value in Sitgen Tables "
            Case "ES"
                Return "Inserte Cuenta de ONG Créditos de proyectos y nota el valor en los cuadros Sitgen "
            Case "PO"
                Return "Insira Conta para ONGs créditos de projectos e memo o valor nas Tabelas Sitgen "
            Case "FR"
                Return "Insérez compte pour les ONG crédits provenant de projets et note la valeur dans les tableaux Sitgen "
            ' The Italian text tells the user to use Sitgen, where the foreign texts ask them to
            ' record the value in the Sitgen tables.
            Case Else
                Return "Non è stato caricato il conto dei Crediti Ong verso progetti, utilizzare la Sitgen!!! "
        End Select


Errore:
        Exit Function
        Resume Next
    End Function


    ''' <summary>
    ''' Warning about the account for debits from projects toward the NGO, built exactly like
    ''' S_WarnAccNgosCredits.
    ''' </summary>
    Public Function S_WarnAccDebitsToNgo() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Insert Account for Debits from Projects to NGO and memo the value in Sitgen Tables "
            Case "ES"
                Return "Inserte Cuenta de Egresos del Proyecto para ONG y nota el valor en los cuadros Sitgen "
            Case "PO"
                Return "Insira Conta para Débitos de Projetos para ONG e memo o valor nas Tabelas Sitgen "
            Case "FR"
                Return "Insérez compte pour les débits de projet pour les ONG et le mémo de la valeur dans les tableaux Sitgen "
            ' Default branch; the text ends in "!!! " like the other Italian account warnings.
            Case Else
                Return "Non è stato caricato il conto dei Debiti progetti v/Ong, utilizzare la Sitgen!!! "
        End Select


Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Unlike the functions around it, this one sets its result by assigning to the function name
    ''' instead of using Return. Execution therefore always runs past End Select into Errore and
    ''' leaves through Exit Function with the assigned text.
    ''' </summary>
    Public Function S_WarnAccCompensazioni() As String

        On Error GoTo Errore

        ' Presetting the Italian text means an error inside the Select still exits through Errore
        ' with a usable message instead of Nothing.
        S_WarnAccCompensazioni = "Non è stato caricato il conto delle compensazioni tra progetti , utilizzare la Sitgen!!! "
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnAccCompensazioni = "Insert Account for Compensation between Projects, enter the value in Sitgen Tables "
            Case "ES"
                S_WarnAccCompensazioni = "Inserte cuenta para compensación entre proyectos, introduzca el valor en los cuadros Sitgen "
            Case "PO"
                S_WarnAccCompensazioni = "Insira conta para compensação entre projetos, digite o valor nas Tabelas Sitgen "
            Case "FR"
                S_WarnAccCompensazioni = "Insérez compte pour la compensation entre projets, entrez la valeur dans les tableaux Sitgen "
            ' Repeats the preset value, so an unmatched code such as "DE" yields the same Italian
            ' text on both the normal and the error path.
            Case Else
                S_WarnAccCompensazioni = "Non è stato caricato il conto delle compensazioni tra progetti , utilizzare la Sitgen!!! "
        End Select

' Here the label is also the normal exit: Exit Function returns whatever S_WarnAccCompensazioni
' holds, for example the English sentence when Id_LinguaClient is "EN".
Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Prompt text asking the user to enter the payment conditions.
    ''' </summary>
    Public Function S_QInserisciModPag() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Enter payments conditions "
            Case "ES"
                Return "Condiciones de pago Ingresa "
            Case "PO"
                Return "Digite condições de pagamento "
            Case "FR"
                Return "Insérez  Paiement "
            Case Else
                Return "Inserisci le modalità di pagamento "
        End Select


Errore:
        Exit Function
        Resume Next

    End Function

    ''' <summary>
    ''' Warning that a payment is already recorded and the record cannot be changed; the foreign
    ''' texts are one line, the Italian one is two.
    ''' </summary>
    Public Function S_WarnPaymReg() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Payment already entered, you may not change this record!!!! "
            Case "ES"
                Return "Pago ya entró, no puede cambiar este registro !!!! "
            Case "PO"
                Return "O pagamento já entrou, você não pode alterar este registro !!!! "
            Case "FR"
                Return "Paiement déjà entré, vous ne pouvez pas modifier cette fiche !!!! "
            Case Else
                ' vbNewLine splits the message after the first sentence. & and + both concatenate
                ' here because every operand is a String, giving "Pagamento già contabilizzato! "
                ' on the first line and "Non è possibile modificare la registrazione " on the
                ' second.
                Return "Pagamento già contabilizzato! " & vbNewLine + "Non è possibile modificare la registrazione "
        End Select

Errore:
        Exit Function
        Resume Next

    End Function



    ''' <summary>
    ''' Label placed before an invoice number. Each text ends in spaces, so a number concatenated
    ''' after it stays separated: "Fattura Nr. " &amp; "12" gives "Fattura Nr. 12", and the English
    ''' one gives "Invoice Record Nr.   12".
    ''' </summary>
    Public Function S_InfoFatturaNr() As String

        On Error GoTo Errore

        ' "ES" and "PO" return the identical string "Factura Nr. ".
        Select Case Id_LinguaClient
            Case "EN"
                Return "Invoice Record Nr.   "
            Case "ES"
                Return "Factura Nr. "
            Case "PO"
                Return "Factura Nr. "
            Case "FR"
                Return "Facture Nr. "
            Case Else
                Return "Fattura Nr. "
        End Select


Errore:
        Exit Function
        Resume Next

    End Function

    ''' <summary>
    ''' Label placed before a credit note number, built the same way as S_InfoFatturaNr, with
    ''' trailing spaces kept in every language.
    ''' </summary>
    Public Function S_InfoAccreditoNr() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Credit Note Nr.   "
            Case "ES"
                ' "ES" and "PO" again share one text, "Nota de Crédito Nr. ".
                Return "Nota de Crédito Nr. "
            Case "PO"
                Return "Nota de Crédito Nr. "
            Case "FR"
                Return "Note de crédit Nr. "
            Case Else
                Return "Accredito Nr. "
        End Select


Errore:
        Exit Function
        Resume Next

    End Function

    ''' <summary>
    ''' Warning after errors in an export. The foreign texts say the data will not be removed from
    ''' the main database; the Italian text only says deletion is not possible.
    ''' </summary>
    Public Function S_WarnErrArchive() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Some errors encountered during export, data will not be removed from main Database!!! "
            Case "ES"
                Return "Algunos errores encontrados durante la exportación, los datos no se eliminarán de la base de datos principal !!! "
            Case "PO"
                Return "Alguns erros encontrados durante a exportação, os dados não serão removidos do banco de dados principal !!! "
            Case "FR"
                Return "Certaines erreurs rencontrées lors de l'exportation, les données ne seront pas supprimés de la base de données principale !!! "
            Case Else
                Return "Sono stati individuati degli errori, non è possibile eliminare!!! "
        End Select

Errore:
        Exit Function
        Resume Next
    End Function


    ''' <summary>
    ''' Warning that the interim dates for a project are missing; the foreign texts ask the user to
    ''' insert them.
    ''' </summary>
    Public Function S_WarnDateInterim() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Insert interim dates for project "
            Case "ES"
                Return "Inserte fechas intermedia para proyectos "
            Case "PO"
                Return "Insira datas intermediárias para projeto "
            Case "FR"
                Return "Insérez les dates intérimaires pour le projet "
            Case Else
                ' Unlike the foreign texts, the Italian fallback states a fact rather than asking
                ' for input.
                Return "Mancano le date interim "
        End Select
Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Message that invites the user to go to lunch while a long task may still finish; S_BuonCaffe
    ''' is the coffee variant with the same shape.
    ''' </summary>
    Public Function S_BuonPranzo() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Well, have a good meal, probably I have finished when you come back...... "
            Case "ES"
                Return "Bueno, tener una buena comida, probablemente he acabado cuando vuelvas ...... "
            Case "PO"
                Return "Bem, ter uma boa refeição, provavelmente eu terminar quando você voltar ...... "
            Case "FR"
                Return "Eh bien, avoir un bon repas, probablement que je l'ai terminé quand vous revenez ...... "
            Case Else
                Return "Se vuoi così, vai pure a pranzo, magari quando torni avrò terminato.......... "
        End Select
Errore:
        Exit Function
        Resume Next

    End Function

    ''' <summary>
    ''' Coffee version of S_BuonPranzo; only the wording differs, the control flow and error exit
    ''' are the same.
    ''' </summary>
    Public Function S_BuonCaffe() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Well, take a coffee, probably I have finished when you come back...... "
            Case "ES"
                Return "Bueno, tomar un café, probablemente he acabado cuando vuelvas ...... "
            Case "PO"
                Return "Bem, tomar um café, provavelmente eu terminar quando você voltar ...... "
            Case "FR"
                Return "Eh bien, prendre un café, probablement que je l'ai terminé quand vous revenez .......... "
            Case Else
                Return "Se vuoi così, vai a prendere un caffè, magari quando torni avrò terminato.......... "
        End Select
Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Warning that no currency was found for the branch. Every language returns two lines joined
    ''' by vbNewLine: the first points to the XLS file, the second to adding the currency.
    ''' </summary>
    Public Function S_WarnMissCurrFromXls() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Currency is missing in this branch, plese check XLS file " & vbNewLine & " or add new Currency "
            Case "ES"
                Return "Moneda que falta en esta rama, plese cheque archivo XLS " & vbNewLine & " y añadir nueva moneda  "
            Case "PO"
                Return "Moeda está faltando neste ramo, plese Verificação arquivo XLS " & vbNewLine & " e acrescentar novas Moeda  "
            Case "FR"
                Return "Devise est manquant dans cette branche, plese fichier XLS à cocher " & vbNewLine & " ou ajouter nouvelle devise  "
            Case Else
                ' The line break sits between the XLS check and the suggestion to add the
                ' currency, so both stay visible as separate lines.
                Return "Non è stata trovata la Valuta per la sede, controlla le valute nel file XLS" & vbNewLine & " o aggiungi la Valuta "

        End Select
Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Yes/no question text asking whether to export to an Excel file.
    ''' </summary>
    Public Function S_AskExpXls() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I export to Excel File?"
            Case "ES"
                Return "Debo exportar a Excel archivo?"
            Case "PO"
                Return "Devo exportar para arquivo do Excel?"
            Case "FR"
                Return "Devrais-je Exporter vers un fichier Excel?"
            Case Else
                Return "Esporto in Excel?"
        End Select
Errore:
        Exit Function
        Resume Next
    End Function


    ''' <summary>
    ''' Question text asking whether to export the details.
    ''' </summary>
    Public Function S_AskExpDet() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I export your details?"
            Case "ES"
                Return "Debo exportar todos sus datos?"
            Case "PO"
                Return "Devo exportar todos os seus dados?"
            Case "FR"
                Return "Devrais-je exporter tous vos détails?"
            Case Else
                Return "Esporto il dettaglio ?"
        End Select
Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Question about exporting per-month data; the English text names monthly expense plans, the
    ''' Italian one a summary per month.
    ''' </summary>
    Public Function S_AskExpDetMep() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I export your monthly exp. plans?"
            Case "ES"
                Return "Debo exportar todos sus datos mensual?"
            Case "PO"
                Return "Devo exportar todos os seus dados mensal?"
            Case "FR"
                Return "Devrais-je exporter tous vos détailsde mensuel?"
            Case Else
                Return "Esporto il riepilogo per mese?"
        End Select
Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Question about exporting details by counter-account, called C/Account in English and
    ''' C/Partite in Italian.
    ''' </summary>
    Public Function S_AskExpDetCP() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I export details by C/Account?"
            Case "ES"
                Return "Debo exportar todos para cuenta?"
            Case "PO"
                Return "Devo exportar todos para contas?"
            Case "FR"
                Return "Devrais-je exporter tous vos détailsde des comptes?"
            Case Else
                Return "Esporto il dettaglio delle C/Partite?"
        End Select
Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Question about exporting the details taken from bookkeeping.
    ''' </summary>
    Public Function S_AskExpDetPn() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I export your details from Bookkeeping?"
            Case "ES"
                Return "Debo exportar todos sus datos de contabilidad?"
            Case "PO"
                Return "Devo exportar todos os seus dados de Escrituração?"
            Case "FR"
                Return "Devrais-je exporter tous vos détails de de Comptabilité?"
            Case Else
                Return "Esporto il dettaglio della Contabilità?"
        End Select
Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Question text asking whether to start an import; the English one is worded as a command, the
    ''' others as "should I".
    ''' </summary>
    Public Function S_AskImport() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Start import ?"
            Case "ES"
                Return "Debo emportar ?"
            Case "PO"
                Return "Devo emportar ?"
            Case "FR"
                Return "Devrais-je enporter ?"
            Case Else
                Return "Importo ?"
        End Select
Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Question asking whether to save, or post, the data into bookkeeping; the Italian fallback is
    ''' the single word "Contabilizzo?".
    ''' </summary>
    Public Function S_SalvoPn() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I save in Bookkeeping?"
            Case "ES"
                Return "Debo salvar en Contabilidad?"
            Case "PO"
                Return "Devo salvar em contabilidade?"
            Case "FR"
                Return "Dois-je enregistrer dans Comptabilité?"
            Case Else
                Return "Contabilizzo?"
        End Select
Errore:
        Exit Function
        Resume Next
    End Function


    ''' <summary>
    ''' Question about exporting the bookkeeping itself, as opposed to S_AskExpDetPn, which asks
    ''' about details from bookkeeping.
    ''' </summary>
    Public Function S_AskExpDetContab() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I export your Bookkeeping?"
            Case "ES"
                Return "Debo exportar la contabilitad?"
            Case "PO"
                Return "Devo exportar sua contabilidade?"
            Case "FR"
                Return "Devrais-je exporter votre Comptabilité?"
            Case Else
                Return "Esporto il dettaglio della contabilità?"
        End Select
Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Question asking whether to limit the work to local records only.
    ''' </summary>
    Public Function S_AskSoloLoco() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I use only local records?"
            Case "ES"
                Return "Debo usar sólo los registros locales?"
            Case "PO"
                Return "Devo usar somente os registros locais?"
            Case "FR"
                Return "Dois-je utiliser uniquement les enregistrements locaux?"
            Case Else
                Return "Vuoi solo i movimenti in loco?"
        End Select
Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Question about showing only the interim budget; the Spanish, Portuguese, French and Italian
    ''' texts speak of the budget of the period.
    ''' </summary>
    Public Function S_AskSoloInterim() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I use only interim budget?"
            Case "ES"
                Return "Para mostrar solo el presupuesto del período?"
            Case "PO"
                Return "Você quer ver apenas o orçamento do período?"
            Case "FR"
                Return "Voulez-vous voir que le budget de l'exercice?"
            Case Else
                Return "Vuoi Visualizzare solo il budget del periodo?"
        End Select

Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Question asking whether to create the budget table.
    ''' </summary>
    Public Function S_AskCreaBudget() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I create the budget table?"
            Case "ES"
                Return "Debería crear la tabla de presupuesto?"
            Case "PO"
                Return "Devo criar a tabela de orçamento?"
            Case "FR"
                Return "Dois-je créer la table de budget?"
            Case Else
                Return "Vuoi creare  il budget ?"
        End Select

Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Question asking whether to export the budgets.
    ''' </summary>
    Public Function S_AskExpBudget() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I export the budgets?"
            Case "ES"
                Return "Debería exportar las tablas de presupuesto?"
            Case "PO"
                Return "Devo exportar  tabela de orçamento?"
            Case "FR"
                Return "Dois-je exporter la table de budget?"
            Case Else
                Return "Vuoi esportare i budget ?"
        End Select

Errore:
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Confirmation text for exporting the financial plan of every project. The Italian fallback
    ''' asks whether the user is sure, where the other languages ask "should I".
    ''' </summary>
    Public Function S_ExpPianFin() As String

        On Error GoTo Errore

        Select Case Id_LinguaClient
            Case "EN"
                Return "Should I export Financial Plan for all your projects?"
            Case "ES"
                Return "Debo exportar Plan Financiero para todos sus proyectos?"
            Case "PO"
                Return "Devo exportar Plano Financeiro para todos os seus projetos?"
            Case "FR"
                Return "Devrais-je exporter plan financier pour tous vos projets?"
            Case Else
                Return "Sei sicuro di voler esportare il previsionale di tutti progetti ? "
        End Select


' As in the other functions, this label is reached only through the error jump, and the function
' then returns Nothing.
Errore:
        Exit Function
        Resume Next
    End Function

End Module
