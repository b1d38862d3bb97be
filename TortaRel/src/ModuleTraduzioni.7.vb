' Supplies user-facing message texts in five languages, with one parameterless function per
' message, as one more part of the partial module ModuleTraduzioni. Each function reads the shared
' Id_LinguaClient value and branches on the codes EN, ES, PO and FR. Any other value falls back to
' Italian. No function keeps state of its own, so the returned text follows whatever
' Id_LinguaClient holds at call time and no call order is needed. Every function starts with On
' Error Resume Next, so a run-time error inside it is not passed on to the caller.
Partial Module ModuleTraduzioni

    ''' <summary>
    ''' Returns the two-line warning that printing needs the accounting converted because the budget
    ''' is in a foreign currency. The string is rebuilt by concatenation on every call rather than
    ''' cached.
    ''' </summary>
    Public Function S_WarnDeviConvertireInValuta() As String
        ' Any run-time error makes execution resume at the next statement. If no branch manages to
        ' assign the function name, the result is the String default, Nothing, so a caller showing
        ' it should expect that possibility.
        On Error Resume Next
        ' The selector is compared against each Case literal in order, and only the first match
        ' runs. For example, Id_LinguaClient = "FR" returns the French text, while "DE" matches
        ' none of the four codes and reaches Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                ' The trailing & with line continuation joins both fragments into one string, and
                ' vbCrLf splits it for display. So "EN" yields the sentence about converting the
                ' accounting on the first line and the foreign-currency budget remark on the
                ' second.
                S_WarnDeviConvertireInValuta = "For printing you must convert the accounting !!!!  " & vbCrLf &
                                               " The budget is in foreign currency. "
            Case "ES"
                S_WarnDeviConvertireInValuta = "Para la impresión debe convertir el contable !!!!  " & vbCrLf &
                                               " El presupuesto es en moneda extranjera. "
            Case "PO"
                S_WarnDeviConvertireInValuta = "Para a impressão de que você deve converter a contabilização !!!!  " & vbCrLf &
                                                " O orçamento é em moeda estrangeira. "
            Case "FR"
                S_WarnDeviConvertireInValuta = "Pour l'impression, vous devez convertir la comptabilité !!!!  " & vbCrLf &
                                               " Le budget est en devises étrangères. "
            ' Case Else holds the Italian text and is also the default for every unrecognised
            ' code. A new language therefore needs its own Case added above this line, or its
            ' users will see Italian.
            Case Else
                S_WarnDeviConvertireInValuta = "Per la stampa devi convertire la contabilità!!!! " & vbCrLf &
                                               "Il budget è in valuta diversa dall'euro. "
        End Select
    End Function
    ''' <summary>
    ''' Returns the warning that one set of records may hold accounts of only one project together
    ''' with NGO accounts. The Italian fallback words it as not being able to load two projects
    ''' together. The branches are not literal translations of each other, so each must be edited by
    ''' hand when the meaning changes.
    ''' </summary>
    Public Function S_WarnOneProjectPerRec() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnOneProjectPerRec = "In the same records you may enter only one project and NGOs accounts "
            Case "ES"
                S_WarnOneProjectPerRec = "En los mismos registros puede introducir sólo las cuentas de uno de los proyectos y ONG "
            Case "PO"
                S_WarnOneProjectPerRec = "Nos mesmos registros que você pode inserir apenas um projeto e ONGs contas "
            Case "FR"
                S_WarnOneProjectPerRec = "Dans les mêmes documents que vous pouvez entrer uniquement les comptes du une projet et  ONG "
            Case Else
                S_WarnOneProjectPerRec = "Non è possibile caricare due progetti insieme!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns the warning about invoice and registration dates. The Italian text gives the rule
    ''' most plainly: an invoice dated the 10th against a registration dated the 9th is the case
    ''' described, since the invoice date would be greater.
    ''' </summary>
    Public Function S_WarnDataFattura() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnDataFattura = "Invoice Date may not follow entering date!!! "
            Case "ES"
                S_WarnDataFattura = "La fecha de Factura  no puede seguir a la fecha de entrar !!! "
            Case "PO"
                S_WarnDataFattura = "Data da fatura não pode seguir entrando data !!! "
            Case "FR"
                S_WarnDataFattura = "Date de Facture peut ne pas suivre la date entrant !!! "
            Case Else
                S_WarnDataFattura = "La data fattura non può essere maggiore della data di registrazione "
        End Select
    End Function
    ''' <summary>
    ''' Generic refusal text. S_WarnNonConsentitoSaldoNo0 and S_WarnNonConsentitoSaldo reuse the
    ''' same opening sentence, with dots instead of exclamation marks, and add a reason on a second
    ''' line.
    ''' </summary>
    Public Function S_WarnNonConsentito() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnNonConsentito = "This action is not allowed!!! "
            Case "ES"
                S_WarnNonConsentito = "No se permite esta acción !!! "
            Case "PO"
                S_WarnNonConsentito = "Não é permitida esta acção !!! "
            Case "FR"
                S_WarnNonConsentito = "Cette action est pas autorisé !!! "
            Case Else
                S_WarnNonConsentito = "Questa operazione non è consentita!!!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns the refusal plus, after vbCrLf, the reason that the balance in currency is not zero.
    ''' English says "Balance" while Spanish, Portuguese and French speak of the amount in the
    ''' currency.
    ''' </summary>
    Public Function S_WarnNonConsentitoSaldoNo0() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                ' With "EN" the result is two lines: "This action is not allowed.... " and then
                ' "Balance in Currency is not zero....".
                S_WarnNonConsentitoSaldoNo0 = "This action is not allowed.... " & vbCrLf & "Balance in Currency is not zero...."
            Case "ES"
                S_WarnNonConsentitoSaldoNo0 = "No se permite esta acción.... " & vbCrLf & "El monto en la moneda no es igual a cero....."
            Case "PO"
                S_WarnNonConsentitoSaldoNo0 = "Não é permitida esta acção.... " & vbCrLf & "O valor na moeda não é igual a zero"
            Case "FR"
                S_WarnNonConsentitoSaldoNo0 = "Cette action est pas autorisé.... " & vbCrLf & "Le montant en devise n'est pas égal à zéro...."
            Case Else
                S_WarnNonConsentitoSaldoNo0 = "Questa operazione non è consentita.... " & vbCrLf & "Il saldo in valuta non è zero..."
        End Select
    End Function
    ''' <summary>
    ''' Returns the same refusal as S_WarnNonConsentitoSaldoNo0, with a second line telling the user
    ''' to filter by currency instead of citing a non-zero balance.
    ''' </summary>
    Public Function S_WarnNonConsentitoSaldo() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnNonConsentitoSaldo = "This action is not allowed.... " & vbCrLf & "Filter by currency!!"
            Case "ES"
                S_WarnNonConsentitoSaldo = "No se permite esta acción.... " & vbCrLf & "Filtrar por moneda!!"
            Case "PO"
                S_WarnNonConsentitoSaldo = "Não é permitida esta acção.... " & vbCrLf & "Filtro  moeda!!"
            Case "FR"
                S_WarnNonConsentitoSaldo = "Cette action est pas autorisé.... " & vbCrLf & "Filtres la monnaie!!"
            Case Else
                S_WarnNonConsentitoSaldo = "Questa operazione non è consentita.... " & vbCrLf & "Filtra per valuta!!"
        End Select
    End Function
    ''' <summary>
    ''' Returns a label for the exchange-difference record number. Each branch ends in whitespace so
    ''' that a number concatenated after it stays separated. For example, the Italian text &amp; 42
    ''' gives "Differenza cambio Registrazione Numero  42" with two spaces, while the Portuguese
    ''' text leaves one.
    ''' </summary>
    Public Function S_InfoRcdNrDC() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoRcdNrDC = "Exchange difference Record Number  "
            Case "ES"
                S_InfoRcdNrDC = "Diferencia de cambio Número De Registro  "
            Case "PO"
                S_InfoRcdNrDC = "Diferença de câmbio  Número do Registro "
            Case "FR"
                S_InfoRcdNrDC = "L'écart de change Numéro du enregistrement "
            Case Else
                S_InfoRcdNrDC = "Differenza cambio Registrazione Numero  "
        End Select
    End Function
    ''' <summary>
    ''' Returns the message about the missing system account for received transfers. The four
    ''' foreign branches tell the user to enter it and record it in the Sitgen tables. The Italian
    ''' fallback only states that the system account for available currencies has not been loaded
    ''' and does not mention Sitgen.
    ''' </summary>
    Public Function S_WarnAccTransfers() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnAccTransfers = "Insert Account for Transfers received  and memo the value in Sitgen Tables "
            Case "ES"
                S_WarnAccTransfers = "Inserte cuenta para transferencias recibidas y nota el valor en los cuadros Sitgen "
            Case "PO"
                S_WarnAccTransfers = "Insira conta para transferências recebidas e memo o valor nas Tabelas Sitgen "
            Case "FR"
                S_WarnAccTransfers = "Insérez compte pour les transferts reçus et mémo de la valeur dans les tableaux Sitgen "
            Case Else
                S_WarnAccTransfers = "Non è stato caricato il conto di sistema per le valute disponibili "
        End Select
    End Function
    ''' <summary>
    ''' Same shape as S_WarnAccTransfers, for the local charges account. Only the Italian branch
    ''' specifies that the charges belong to the staff, and like its neighbour it omits the Sitgen
    ''' instruction.
    ''' </summary>
    Public Function S_WarnAccMissing() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnAccMissing = "Insert Account for The Local Charges  and memo the value in Sitgen Tables "
            Case "ES"
                S_WarnAccMissing = "Inserte cuenta para cargos locales y nota el valor en los cuadros Sitgen "
            Case "PO"
                S_WarnAccMissing = "Insira conta para tarifas locais e memo o valor nas Tabelas Sitgen "
            Case "FR"
                S_WarnAccMissing = "Insérez compte des taxes locales et mémo de la valeur dans les tableaux Sitgen "
            Case Else
                S_WarnAccMissing = "Non è stato caricato il conto di sistema per gli oneri locali dello staff "
        End Select
    End Function

    ''' <summary>
    ''' Returns the missing-account message for NGO credits from projects. Here the Italian branch
    ''' does point to Sitgen, unlike the two messages above, so wording across these account
    ''' messages is not uniform.
    ''' </summary>
    Public Function S_WarnAccNgosCredits() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnAccNgosCredits = "Insert Account for NGOs Credits from projects  and memo the value in Sitgen Tables "
            Case "ES"
                S_WarnAccNgosCredits = "Inserte Cuenta de ONG Créditos de proyectos y nota el valor en los cuadros Sitgen "
            Case "PO"
                S_WarnAccNgosCredits = "Insira Conta para ONGs créditos de projectos e memo o valor nas Tabelas Sitgen "
            Case "FR"
                S_WarnAccNgosCredits = "Insérez compte pour les ONG crédits provenant de projets et note la valeur dans les tableaux Sitgen "
            Case Else
                S_WarnAccNgosCredits = "Non è stato caricato il conto dei Crediti Ong verso progetti, utilizzare la Sitgen!!! "
        End Select
    End Function
    ''' <summary>
    ''' Counterpart of S_WarnAccNgosCredits for the opposite direction: debits owed by projects to
    ''' the NGO. It follows the same layout of account name plus the Sitgen tables.
    ''' </summary>
    Public Function S_WarnAccDebitsToNgo() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnAccDebitsToNgo = "Insert Account for Debits from Projects to NGO and memo the value in Sitgen Tables "
            Case "ES"
                S_WarnAccDebitsToNgo = "Inserte Cuenta de Egresos del Proyecto para ONG y nota el valor en los cuadros Sitgen "
            Case "PO"
                S_WarnAccDebitsToNgo = "Insira Conta para Débitos de Projetos para ONG e memo o valor nas Tabelas Sitgen "
            Case "FR"
                S_WarnAccDebitsToNgo = "Insérez compte pour les débits de projet pour les ONG et le mémo de la valeur dans les tableaux Sitgen "
            Case Else
                S_WarnAccDebitsToNgo = "Non è stato caricato il conto dei Debiti progetti v/Ong, utilizzare la Sitgen!!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns the missing-account message for compensation between projects. It closes the group
    ''' of five account warnings, each of which names one system account that must be set before the
    ''' related posting can be described.
    ''' </summary>
    Public Function S_WarnAccCompensazioni() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnAccCompensazioni = "Insert Account for Compensation between Projects, enter the value in Sitgen Tables "
            Case "ES"
                S_WarnAccCompensazioni = "Inserte cuenta para compensación entre proyectos, introduzca el valor en los cuadros Sitgen "
            Case "PO"
                S_WarnAccCompensazioni = "Insira conta para compensação entre projetos, digite o valor nas Tabelas Sitgen "
            Case "FR"
                S_WarnAccCompensazioni = "Insérez compte pour la compensation entre projets, entrez la valeur dans les tableaux Sitgen "
            Case Else
                S_WarnAccCompensazioni = "Non è stato caricato il conto delle compensazioni tra progetti , utilizzare la Sitgen!!! "
        End Select
    End Function
    ''' <summary>
    ''' Prompt asking for payment conditions. The trailing space in every branch lets appended text
    ''' remain separated, as in the label functions.
    ''' </summary>
    Public Function S_QInserisciModPag() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_QInserisciModPag = "Enter payments conditions "
            Case "ES"
                S_QInserisciModPag = "Condiciones de pago Ingresa "
            Case "PO"
                S_QInserisciModPag = "Digite condições de pagamento "
            Case "FR"
                S_QInserisciModPag = "Entrez les conditions de paiement "
            Case Else
                S_QInserisciModPag = "Inserisci le modalità di pagameto "
        End Select
    End Function
    ''' <summary>
    ''' Returns the refusal to change a record whose payment is already entered. Only the Italian
    ''' branch splits it across two lines with vbCrLf; the other four languages stay on a single
    ''' line.
    ''' </summary>
    Public Function S_WarnPaymReg() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnPaymReg = "Payment already entered, you may not change this record!!!! "
            Case "ES"
                S_WarnPaymReg = "Pago ya entró, no puede cambiar este registro !!!! "
            Case "PO"
                S_WarnPaymReg = "O pagamento já entrou, você não pode alterar este registro !!!! "
            Case "FR"
                S_WarnPaymReg = "Paiement déjà entré, vous ne pouvez pas modifier cette fiche !!!! "
            Case Else
                S_WarnPaymReg = "Pagamento già contabilizzato! " & vbCrLf & "Non è possibile modificare la registrazione "
        End Select
    End Function
    ''' <summary>
    ''' Invoice label ending in "Nr. " so a record number can follow it. English carries three
    ''' trailing spaces, so "Invoice Record Nr.   " &amp; 7 shows a wider gap than "Fattura Nr. 7".
    ''' Spanish and Portuguese return identical text.
    ''' </summary>
    Public Function S_InfoFatturaNr() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoFatturaNr = "Invoice Record Nr.   "
            Case "ES"
                S_InfoFatturaNr = "Factura Nr. "
            Case "PO"
                S_InfoFatturaNr = "Factura Nr. "
            Case "FR"
                S_InfoFatturaNr = "Facture Nr. "
            Case Else
                S_InfoFatturaNr = "Fattura Nr. "
        End Select
    End Function
    ''' <summary>
    ''' Credit-note label with the same layout as S_InfoFatturaNr. English again has three trailing
    ''' spaces, and Spanish and Portuguese share one string.
    ''' </summary>
    Public Function S_InfoAccreditoNr() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_InfoAccreditoNr = "Credit Note Nr.   "
            Case "ES"
                S_InfoAccreditoNr = "Nota de Crédito Nr. "
            Case "PO"
                S_InfoAccreditoNr = "Nota de Crédito Nr. "
            Case "FR"
                S_InfoAccreditoNr = "Note de crédit Nr. "
            Case Else
                S_InfoAccreditoNr = "Accredito Nr. "
        End Select
    End Function
    ''' <summary>
    ''' Returns the message that errors occurred during export, so the data stays in the main
    ''' database. The Italian text says errors were found and deletion is not possible, which
    ''' describes the same outcome from the other side.
    ''' </summary>
    Public Function S_WarnErrArchive() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnErrArchive = "Some errors encountered during export, data will not be removed from main Database!!! "
            Case "ES"
                S_WarnErrArchive = "Algunos errores encontrados durante la exportación, los datos no se eliminarán de la base de datos principal !!! "
            Case "PO"
                S_WarnErrArchive = "Alguns erros encontrados durante a exportação, os dados não serão removidos do banco de dados principal !!! "
            Case "FR"
                S_WarnErrArchive = "Certaines erreurs rencontrées lors de l'exportation, les données ne seront pas supprimés de la base de données principale !!! "
            Case Else
                S_WarnErrArchive = "Sono stati individuati degli errori, non è possibile eliminare!!! "
        End Select
    End Function
    ''' <summary>
    ''' Returns the warning that the interim dates of a project are missing. The foreign branches
    ''' ask the user to insert them, while Italian only states that they are absent.
    ''' </summary>
    Public Function S_WarnDateInterim() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnDateInterim = "Insert interim dates for project "
            Case "ES"
                S_WarnDateInterim = "Inserte fechas intermedia para proyectos "
            Case "PO"
                S_WarnDateInterim = "Insira datas intermediárias para projeto "
            Case "FR"
                S_WarnDateInterim = "Insérez les dates intérimaires pour le projet "
            Case Else
                S_WarnDateInterim = "Mancano le date interim "
        End Select
    End Function
    ''' <summary>
    ''' Returns an informal message inviting the user to go to lunch, saying the work may be
    ''' finished by their return. S_BuonCaffe is the same text with a coffee in place of the meal.
    ''' </summary>
    Public Function S_BuonPranzo() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_BuonPranzo = "Well, have a good meal, probably I have finished when you come back...... "
            Case "ES"
                S_BuonPranzo = "Bueno, tener una buena comida, probablemente he acabado cuando vuelvas ...... "
            Case "PO"
                S_BuonPranzo = "Bem, ter uma boa refeição, provavelmente eu terminar quando você voltar ...... "
            Case "FR"
                S_BuonPranzo = "Eh bien, avoir un bon repas, probablement que je l'ai terminé quand vous revenez ...... "
            Case Else
                S_BuonPranzo = "Se vuoi così, vai pure a pranzo, magari quando torni avrò terminato.......... "
        End Select
    End Function
    ''' <summary>
    ''' Coffee variant of S_BuonPranzo. The branches differ only in the trailing dots, which carry
    ''' no meaning for the code.
    ''' </summary>
    Public Function S_BuonCaffe() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_BuonCaffe = "Well, take a coffee, probably I have finished when you come back...... "
            Case "ES"
                S_BuonCaffe = "Bueno, tomar un café, probablemente he acabado cuando vuelvas ...... "
            Case "PO"
                S_BuonCaffe = "Bem, tomar um café, provavelmente eu terminar quando você voltar ...... "
            Case "FR"
                S_BuonCaffe = "Eh bien, prendre un café, probablement que je l'ai terminé quand vous revenez .......... "
            Case Else
                S_BuonCaffe = "Se vuoi così, vai a prendere un caffè, magari quando torni avrò terminato.......... "
        End Select
    End Function
    ''' <summary>
    ''' Returns the two-line warning that no currency was found for the branch, telling the user to
    ''' check the currencies in the XLS file. English and French offer adding a currency as an
    ''' alternative ("or"), while Spanish and Portuguese join it with "and".
    ''' </summary>
    Public Function S_WarnMissCurrFromXls() As String
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                S_WarnMissCurrFromXls = "Currency is missing in this branch, plese check XLS file " & vbCrLf &
                                        " or add new Currency "
            Case "ES"
                S_WarnMissCurrFromXls = "Moneda que falta en esta rama, plese cheque archivo XLS " & vbCrLf &
                                        " y añadir nueva moneda  "
            Case "PO"
                S_WarnMissCurrFromXls = "Moeda está faltando neste ramo, plese verificação arquivo XLS " & vbCrLf &
                                        " e acrescentar novas Moeda  "
            Case "FR"
                S_WarnMissCurrFromXls = "Devise est manquant dans cette branche, plese fichier XLS à cocher " & vbCrLf &
                                        " ou ajouter nouvelle devise  "
            Case Else
                S_WarnMissCurrFromXls = "Non è stata trovata la valuta per la sede, controlla le valute nel file XLS" & vbCrLf &
                                        " o aggiungi la valuta "
        End Select
    End Function
    ''' <summary>
    ''' The yes/no questions begin here, with the question of whether to export to an Excel file.
    ''' Unlike the warnings, these strings end with "?" and no trailing space, so they are meant to
    ''' be shown whole rather than extended. The blank line after On Error is only layout.
    ''' </summary>
    Public Function S_AskExpXls() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_AskExpXls = "Should I export to Excel File?"
            Case "ES"
                S_AskExpXls = "Debo exportar a Excel archivo?"
            Case "PO"
                S_AskExpXls = "Devo exportar para arquivo do Excel?"
            Case "FR"
                S_AskExpXls = "Devrais-je Exporter vers un fichier Excel?"
            Case Else
                S_AskExpXls = "Esporto in Excel?"
        End Select
    End Function
    ''' <summary>
    ''' Asks whether to export the details. The Italian fallback is shorter than the foreign texts,
    ''' which speak of all the user's data.
    ''' </summary>
    Public Function S_AskExpDet() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_AskExpDet = "Should I export your details?"
            Case "ES"
                S_AskExpDet = "Debo exportar todos sus datos?"
            Case "PO"
                S_AskExpDet = "Devo exportar todos os seus dados?"
            Case "FR"
                S_AskExpDet = "Devrais-je exporter tous vos détails?"
            Case Else
                S_AskExpDet = "Esporto il dettaglio ?"
        End Select
    End Function
    ''' <summary>
    ''' Asks whether to export monthly expense plans. Outside English the wording is about monthly
    ''' data or, in Italian, a summary by month, so translations may be read differently by users.
    ''' </summary>
    Public Function S_AskExpDetMep() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_AskExpDetMep = "Should I export your monthly exp. plans?"
            Case "ES"
                S_AskExpDetMep = "Debo exportar todos sus datos mensual?"
            Case "PO"
                S_AskExpDetMep = "Devo exportar todos os seus dados mensal?"
            Case "FR"
                S_AskExpDetMep = "Devrais-je exporter tous vos détailsde mensuel?"
            Case Else
                S_AskExpDetMep = "Esporto il riepilogo per mese?"
        End Select
    End Function
    ''' <summary>
    ''' Asks whether to export details by counter-account, written "C/Account" in English and
    ''' "C/Partite" in Italian. The other languages refer to accounts in general.
    ''' </summary>
    Public Function S_AskExpDetCP() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_AskExpDetCP = "Should I export details by C/Account?"
            Case "ES"
                S_AskExpDetCP = "Debo exportar todos para cuenta?"
            Case "PO"
                S_AskExpDetCP = "Devo exportar todos para contas?"
            Case "FR"
                S_AskExpDetCP = "Devrais-je exporter tous vos détailsde des comptes?"
            Case Else
                S_AskExpDetCP = "Esporto il dettaglio delle C/Partite?"
        End Select
    End Function
    ''' <summary>
    ''' Asks whether to export details from bookkeeping. Its Italian text differs from
    ''' S_AskExpDetContab only by the capital C in "Contabilità", so Italian users cannot tell the
    ''' two prompts apart by wording.
    ''' </summary>
    Public Function S_AskExpDetPn() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_AskExpDetPn = "Should I export your details from Bookkeeping?"
            Case "ES"
                S_AskExpDetPn = "Debo exportar todos sus datos de contabilidad?"
            Case "PO"
                S_AskExpDetPn = "Devo exportar todos os seus dados de Escrituração?"
            Case "FR"
                S_AskExpDetPn = "Devrais-je exporter tous vos détails de de Comptabilité?"
            Case Else
                S_AskExpDetPn = "Esporto il dettaglio della Contabilità?"
        End Select
    End Function
    ''' <summary>
    ''' Asks whether to start the import. The English text is phrased as a command ("Start import
    ''' ?"), while the other languages ask whether the program should import.
    ''' </summary>
    Public Function S_AskImport() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_AskImport = "Start import ?"
            Case "ES"
                S_AskImport = "Debo emportar ?"
            Case "PO"
                S_AskImport = "Devo emportar ?"
            Case "FR"
                S_AskImport = "Devrais-je enporter ?"
            Case Else
                S_AskImport = "Importo ?"
        End Select
    End Function

    ''' <summary>
    ''' Asks whether to save in bookkeeping. The Italian fallback condenses this to the single word
    ''' "Contabilizzo?", which carries the same yes/no meaning.
    ''' </summary>
    Public Function S_SalvoPn() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_SalvoPn = "Should I save in Bookkeeping?"
            Case "ES"
                S_SalvoPn = "Debo salvar en Contabilidad?"
            Case "PO"
                S_SalvoPn = "Devo salvar em contabilidade?"
            Case "FR"
                S_SalvoPn = "Dois-je enregistrer dans Comptabilité?"
            Case Else
                S_SalvoPn = "Contabilizzo?"
        End Select
    End Function
    ''' <summary>
    ''' Asks whether to export the bookkeeping. See S_AskExpDetPn for the near-identical Italian
    ''' text; a change to one of the two prompts should be checked against the other.
    ''' </summary>
    Public Function S_AskExpDetContab() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_AskExpDetContab = "Should I export your Bookkeeping?"
            Case "ES"
                S_AskExpDetContab = "Debo exportar la contabilitad?"
            Case "PO"
                S_AskExpDetContab = "Devo exportar sua contabilidade?"
            Case "FR"
                S_AskExpDetContab = "Devrais-je exporter votre Comptabilité?"
            Case Else
                S_AskExpDetContab = "Esporto il dettaglio della contabilità?"
        End Select
    End Function
    ''' <summary>
    ''' Asks whether to use only local records. The Italian branch instead asks whether the user
    ''' wants only on-site movements, and all five branches end with "?" for a yes/no dialog.
    ''' </summary>
    Public Function S_AskSoloLoco() As String
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                S_AskSoloLoco = "Should I use only local records?"
            Case "ES"
                S_AskSoloLoco = "Debo usar sólo los registros locales?"
            Case "PO"
                S_AskSoloLoco = "Devo usar somente os registros locais?"
            Case "FR"
                S_AskSoloLoco = "Dois-je utiliser uniquement les enregistrements locaux?"
            Case Else
                S_AskSoloLoco = "Vuoi solo i movimenti in loco?"
        End Select
    End Function
End Module
