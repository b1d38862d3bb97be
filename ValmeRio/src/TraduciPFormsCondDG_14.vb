' Relabels the column headers of data grids on several forms according to the client language code
' held in Id_LinguaClient. Each public Sub handles one form: it turns on error resumption, returns
' at once when IsLd does not return True for that form's name string, and then assigns fixed
' header strings to columns picked by numeric position. The codes EN, ES, PO and FR each have
' their own branch, and every other value, empty included, falls to a Case Else set of Italian
' labels. The Subs share no state beyond reading Id_LinguaClient and the form objects, so they can
' be called in any order, and calling one again simply rewrites the same headers.
Partial Module TraduciPFormsCondDG_14

    ''' <summary>
    ''' Sets headers for columns 5 through 8 of Anagrafica.DataGrid1 only; lower-numbered columns
    ''' and any beyond 8 keep whatever text they already had, so a later language switch does not
    ''' reset them.
    ''' </summary>
    Public Sub TraduciFormDataGrid_anagrafica()
        ' With errors resumed, a failing assignment is skipped silently and the next line still
        ' runs: a grid whose Columns has no index 8 would leave that header unchanged while 5, 6
        ' and 7 are still relabelled.
        On Error Resume Next
        ' The form name is passed as a plain string, so it must be kept in step by hand if the
        ' form is renamed; when IsLd gives False nothing on the grid is touched.
        If Not IsLd("anagrafica") Then Exit Sub

        'Chiamata qual'è la form in sè
        Select Case Id_LinguaClient
            ' Matching is on the whole code string, and each branch writes all four headers, so
            ' switching from one language to another fully replaces columns 5 to 8.
            Case "EN"
                Anagrafica.DataGrid1.Columns(5).HeaderText = "Branch"
                Anagrafica.DataGrid1.Columns(6).HeaderText = "Mobile phone"
                Anagrafica.DataGrid1.Columns(7).HeaderText = "Fax"
                Anagrafica.DataGrid1.Columns(8).HeaderText = "E-mail"

            Case "ES"
                Anagrafica.DataGrid1.Columns(5).HeaderText = "Oficina"
                Anagrafica.DataGrid1.Columns(6).HeaderText = "Celular"
                Anagrafica.DataGrid1.Columns(7).HeaderText = "Fax"
                Anagrafica.DataGrid1.Columns(8).HeaderText = "E-mail"

            Case "PO"
                Anagrafica.DataGrid1.Columns(5).HeaderText = "Filial"
                Anagrafica.DataGrid1.Columns(6).HeaderText = "Celular"
                Anagrafica.DataGrid1.Columns(7).HeaderText = "Fax"
                Anagrafica.DataGrid1.Columns(8).HeaderText = "O email"

            Case "FR"
                Anagrafica.DataGrid1.Columns(5).HeaderText = "Branche"
                Anagrafica.DataGrid1.Columns(6).HeaderText = "Téléphone cellulaire"
                Anagrafica.DataGrid1.Columns(7).HeaderText = "Fax"
                Anagrafica.DataGrid1.Columns(8).HeaderText = "Email"



            ' Reached for any code not listed above, including an empty one, so these labels act
            ' as the default set.
            Case Else
                Anagrafica.DataGrid1.Columns(5).HeaderText = "Sede"
                Anagrafica.DataGrid1.Columns(6).HeaderText = "Cellulare"
                Anagrafica.DataGrid1.Columns(7).HeaderText = "Fax"
                Anagrafica.DataGrid1.Columns(8).HeaderText = "E-mail"
        End Select

    End Sub

    ''' <summary>
    ''' Relabels eight columns of the merge grid on Anagrafica_unisci_14, at positions 1, 4, 5, 7,
    ''' 8, 9, 10 and 11; positions 0, 2, 3 and 6 are left as they were.
    ''' </summary>
    Public Sub TraduciFormDataGrid_anagrafica_unisci()
        On Error Resume Next
        ' The string checked here is "anagrafica_unisci" while the grid written belongs to
        ' Anagrafica_unisci_14, so the check and the form reference are two separate names to keep
        ' aligned.
        If Not IsLd("anagrafica_unisci") Then Exit Sub

        'Chiamata qual'è la form in sè
        Select Case Id_LinguaClient
            Case "EN"

                Anagrafica_unisci_14.DataGrid1.Columns(1).HeaderText = "Company Name"
                ' Column 11 is written before the others, but no column is assigned twice in this
                ' branch and errors are resumed, so the order of lines within it does not change
                ' the final headers.
                Anagrafica_unisci_14.DataGrid1.Columns(11).HeaderText = "On"

                Anagrafica_unisci_14.DataGrid1.Columns(4).HeaderText = "TIN"
                Anagrafica_unisci_14.DataGrid1.Columns(5).HeaderText = "VAT Nr."
                Anagrafica_unisci_14.DataGrid1.Columns(7).HeaderText = "Country Residence"
                Anagrafica_unisci_14.DataGrid1.Columns(8).HeaderText = "Branch"
                Anagrafica_unisci_14.DataGrid1.Columns(9).HeaderText = "Born in"
                Anagrafica_unisci_14.DataGrid1.Columns(10).HeaderText = "Distr"

            Case "ES"

                Anagrafica_unisci_14.DataGrid1.Columns(1).HeaderText = "Nombre De La Empresa"
                Anagrafica_unisci_14.DataGrid1.Columns(11).HeaderText = "En"

                ' Columns 4 and 5 receive the same text in this branch, as they do in the PO, FR
                ' and default branches; only EN gives them different labels.
                Anagrafica_unisci_14.DataGrid1.Columns(4).HeaderText = "TIN"
                Anagrafica_unisci_14.DataGrid1.Columns(5).HeaderText = "TIN"
                Anagrafica_unisci_14.DataGrid1.Columns(7).HeaderText = "Residencia Estado"
                Anagrafica_unisci_14.DataGrid1.Columns(8).HeaderText = "Rama Principal"
                Anagrafica_unisci_14.DataGrid1.Columns(9).HeaderText = "Nacido en"
                Anagrafica_unisci_14.DataGrid1.Columns(10).HeaderText = "Prov"

            Case "PO"

                Anagrafica_unisci_14.DataGrid1.Columns(1).HeaderText = "Nome Da Empresa"
                Anagrafica_unisci_14.DataGrid1.Columns(11).HeaderText = "O"

                Anagrafica_unisci_14.DataGrid1.Columns(4).HeaderText = "TIN"
                Anagrafica_unisci_14.DataGrid1.Columns(5).HeaderText = "TIN"
                Anagrafica_unisci_14.DataGrid1.Columns(7).HeaderText = "Estado Residence"
                Anagrafica_unisci_14.DataGrid1.Columns(8).HeaderText = "Filial Comp."
                Anagrafica_unisci_14.DataGrid1.Columns(9).HeaderText = "Nascido em"
                Anagrafica_unisci_14.DataGrid1.Columns(10).HeaderText = "Prov"

            Case "FR"

                Anagrafica_unisci_14.DataGrid1.Columns(1).HeaderText = "Nom de l'entreprise"
                Anagrafica_unisci_14.DataGrid1.Columns(11).HeaderText = "Le"

                Anagrafica_unisci_14.DataGrid1.Columns(4).HeaderText = "TIN"
                Anagrafica_unisci_14.DataGrid1.Columns(5).HeaderText = "TIN"
                Anagrafica_unisci_14.DataGrid1.Columns(7).HeaderText = "Résidence d'État"
                Anagrafica_unisci_14.DataGrid1.Columns(8).HeaderText = "Branche Compétence"
                Anagrafica_unisci_14.DataGrid1.Columns(9).HeaderText = "Né en"
                Anagrafica_unisci_14.DataGrid1.Columns(10).HeaderText = "Prov"

            ' Any code other than the four above ends here, so these Italian labels are what an
            ' unset or unknown language shows.
            Case Else

                Anagrafica_unisci_14.DataGrid1.Columns(1).HeaderText = "Nome Società"
                Anagrafica_unisci_14.DataGrid1.Columns(11).HeaderText = "Il"
                Anagrafica_unisci_14.DataGrid1.Columns(4).HeaderText = "Cod. fisc."
                Anagrafica_unisci_14.DataGrid1.Columns(5).HeaderText = "Cod. fisc."
                Anagrafica_unisci_14.DataGrid1.Columns(7).HeaderText = "Stato Residenza"
                Anagrafica_unisci_14.DataGrid1.Columns(8).HeaderText = "Sede Competenza"
                Anagrafica_unisci_14.DataGrid1.Columns(9).HeaderText = "Nato a"
                Anagrafica_unisci_14.DataGrid1.Columns(10).HeaderText = "Prov"

        End Select

    End Sub

    ''' <summary>
    ''' Touches three columns of Banche.DataGrid1, at positions 14, 15 and 5; on a grid with fewer
    ''' columns the high-index assignments fail and are skipped by the error handler while column 5
    ''' is still set.
    ''' </summary>
    Public Sub TraduciFormDataGrid_banche()
        On Error Resume Next
        ' Same gate as the other Subs: without a True result from IsLd("banche") the Sub leaves
        ' before reading the language code.
        If Not IsLd("banche") Then Exit Sub

        'Chiamata qual'è la form in sè
        Select Case Id_LinguaClient
            Case "EN"
                Banche.DataGrid1.Columns(14).HeaderText = "Project"   'MICA necessario valutazione a livello avanzato
                Banche.DataGrid1.Columns(15).HeaderText = "Curr"
                Banche.DataGrid1.Columns(5).HeaderText = "Account"

            Case "ES"
                Banche.DataGrid1.Columns(14).HeaderText = "Proyecto"
                Banche.DataGrid1.Columns(15).HeaderText = "Mon"
                Banche.DataGrid1.Columns(5).HeaderText = "Cuenta"

            Case "PO"
                Banche.DataGrid1.Columns(14).HeaderText = "Projeto"
                Banche.DataGrid1.Columns(15).HeaderText = "Moeda"
                Banche.DataGrid1.Columns(5).HeaderText = "Conta"

            Case "FR"
                Banche.DataGrid1.Columns(14).HeaderText = "Projet"
                Banche.DataGrid1.Columns(15).HeaderText = "Monn"
                Banche.DataGrid1.Columns(5).HeaderText = "Compte"

            ' Default labels for any language code not matched above, empty included.
            Case Else
                Banche.DataGrid1.Columns(14).HeaderText = "Progetto"
                Banche.DataGrid1.Columns(15).HeaderText = "Val."
                Banche.DataGrid1.Columns(5).HeaderText = "Conto"
        End Select

    End Sub

    ''' <summary>
    ''' Relabels positions 2, 3, 4, 6, 7, 8, 9, 10 and 12 of the payment grid; positions 0, 1, 5 and
    ''' 11 are never written here, so their headers come from elsewhere.
    ''' </summary>
    Public Sub TraduciFormDataGrid_BusteRegistrazionePagamenti()
        On Error Resume Next
        ' The form name string must match what IsLd expects for this form; if it does not, the
        ' grid keeps its current headers in every language.
        If Not IsLd("BusteRegistrazionePagamenti") Then Exit Sub

        'Chiamata qual'è la form in sè
        Select Case Id_LinguaClient
            Case "EN"
                BusteRegistrazionePagamenti.DataGrid1.Columns(10).HeaderText = "Payment?"   'MICA necessario valutazione a livello avanzato
                BusteRegistrazionePagamenti.DataGrid1.Columns(12).HeaderText = "Project"
                BusteRegistrazionePagamenti.DataGrid1.Columns(2).HeaderText = "Collaborator"
                BusteRegistrazionePagamenti.DataGrid1.Columns(3).HeaderText = "Debit or Credit"
                BusteRegistrazionePagamenti.DataGrid1.Columns(4).HeaderText = "Payslip Date"
                BusteRegistrazionePagamenti.DataGrid1.Columns(6).HeaderText = "Currency"
                BusteRegistrazionePagamenti.DataGrid1.Columns(7).HeaderText = "BK rec. Nr."
                BusteRegistrazionePagamenti.DataGrid1.Columns(8).HeaderText = "Gross amount"
                BusteRegistrazionePagamenti.DataGrid1.Columns(9).HeaderText = "Balance Payslip"

            Case "ES"
                BusteRegistrazionePagamenti.DataGrid1.Columns(10).HeaderText = "Pago?"   'MICA necessario valutazione a livello avanzato
                BusteRegistrazionePagamenti.DataGrid1.Columns(12).HeaderText = "Proyecto"
                BusteRegistrazionePagamenti.DataGrid1.Columns(2).HeaderText = "Colaborador"
                BusteRegistrazionePagamenti.DataGrid1.Columns(3).HeaderText = "Débito o Crédito"
                BusteRegistrazionePagamenti.DataGrid1.Columns(4).HeaderText = "Fecha B.Pago"
                BusteRegistrazionePagamenti.DataGrid1.Columns(6).HeaderText = "Moneda"
                BusteRegistrazionePagamenti.DataGrid1.Columns(7).HeaderText = "N. Reg.Prima nota"
                BusteRegistrazionePagamenti.DataGrid1.Columns(8).HeaderText = "Importe bruto"
                BusteRegistrazionePagamenti.DataGrid1.Columns(9).HeaderText = "Equilibrio de sobres"

            Case "PO"
                ' Unlike EN and ES, this branch and FR carry no trailing remark, but the column
                ' layout written is the same nine positions.
                BusteRegistrazionePagamenti.DataGrid1.Columns(10).HeaderText = "Pagamento?"
                BusteRegistrazionePagamenti.DataGrid1.Columns(12).HeaderText = "Projeto"
                BusteRegistrazionePagamenti.DataGrid1.Columns(2).HeaderText = "Colaborador"
                BusteRegistrazionePagamenti.DataGrid1.Columns(3).HeaderText = "Dívida ou Reversão"
                BusteRegistrazionePagamenti.DataGrid1.Columns(4).HeaderText = "Data Folha de p."
                BusteRegistrazionePagamenti.DataGrid1.Columns(6).HeaderText = "Moeda"
                BusteRegistrazionePagamenti.DataGrid1.Columns(7).HeaderText = "N. Reg.Prima nota"
                BusteRegistrazionePagamenti.DataGrid1.Columns(8).HeaderText = "Valor bruto"
                BusteRegistrazionePagamenti.DataGrid1.Columns(9).HeaderText = "Equilíbrio Envelope"

            Case "FR"
                BusteRegistrazionePagamenti.DataGrid1.Columns(10).HeaderText = "Paiement?"
                BusteRegistrazionePagamenti.DataGrid1.Columns(12).HeaderText = "Projet"
                BusteRegistrazionePagamenti.DataGrid1.Columns(2).HeaderText = "Collaborateur"
                BusteRegistrazionePagamenti.DataGrid1.Columns(3).HeaderText = "Dette ou Reversal"
                BusteRegistrazionePagamenti.DataGrid1.Columns(4).HeaderText = "Date Bulletin"
                BusteRegistrazionePagamenti.DataGrid1.Columns(6).HeaderText = "Monnaie"
                BusteRegistrazionePagamenti.DataGrid1.Columns(7).HeaderText = "N. Reg.Prima Note"
                BusteRegistrazionePagamenti.DataGrid1.Columns(8).HeaderText = "Montant brut"
                BusteRegistrazionePagamenti.DataGrid1.Columns(9).HeaderText = "Solde Envelope"

            ' In this branch column 10 is assigned twice, first at the top and again at the end.
            Case Else
                BusteRegistrazionePagamenti.DataGrid1.Columns(10).HeaderText = "Pagamento ?"
                BusteRegistrazionePagamenti.DataGrid1.Columns(12).HeaderText = "Progetto"
                BusteRegistrazionePagamenti.DataGrid1.Columns(2).HeaderText = "Collaboratore"
                BusteRegistrazionePagamenti.DataGrid1.Columns(3).HeaderText = "Debito o Storno"
                BusteRegistrazionePagamenti.DataGrid1.Columns(4).HeaderText = "Data busta"
                BusteRegistrazionePagamenti.DataGrid1.Columns(6).HeaderText = "Valuta"
                BusteRegistrazionePagamenti.DataGrid1.Columns(7).HeaderText = "N. Reg.Prima nota"
                BusteRegistrazionePagamenti.DataGrid1.Columns(8).HeaderText = "Importo Lordo"
                BusteRegistrazionePagamenti.DataGrid1.Columns(9).HeaderText = "Saldo Busta"
                ' Because this line runs after the earlier column 10 assignment, its text is the
                ' one that stays, so in the default language column 10 shows this label while the
                ' other branches leave it with the payment question; moving or removing either
                ' line changes which text is displayed.
                BusteRegistrazionePagamenti.DataGrid1.Columns(10).HeaderText = "Saldo Busta Euro"

        End Select

    End Sub

    ''' <summary>
    ''' Writes columns 1 to 6 of Cambi.DataGrid1 in ascending order, leaving column 0 and anything
    ''' past 6 untouched; the label sets match those used for CambiDiretti below, so keeping the two
    ''' grids worded alike means editing both Subs.
    ''' </summary>
    Public Sub TraduciFormDataGrid_cambi()
        On Error Resume Next
        ' Returns before any header is touched unless IsLd("cambi") is True.
        If Not IsLd("cambi") Then Exit Sub

        'Chiamata qual'è la form in sè
        Select Case Id_LinguaClient
            Case "EN"
                Cambi.DataGrid1.Columns(1).HeaderText = "Project"
                Cambi.DataGrid1.Columns(2).HeaderText = "Currency"
                Cambi.DataGrid1.Columns(3).HeaderText = "From"
                Cambi.DataGrid1.Columns(4).HeaderText = "Until"
                Cambi.DataGrid1.Columns(5).HeaderText = "Exchange rate used"
                Cambi.DataGrid1.Columns(6).HeaderText = "Exchange rate calculated"

            Case "ES"
                Cambi.DataGrid1.Columns(1).HeaderText = "Proyecto"
                Cambi.DataGrid1.Columns(2).HeaderText = "Moneda"
                Cambi.DataGrid1.Columns(3).HeaderText = "Desde"
                Cambi.DataGrid1.Columns(4).HeaderText = "Hasta"
                Cambi.DataGrid1.Columns(5).HeaderText = "Tipo de cambio utilizado"
                Cambi.DataGrid1.Columns(6).HeaderText = "Cambio calculado"

            Case "PO"
                Cambi.DataGrid1.Columns(1).HeaderText = "Projeto"
                Cambi.DataGrid1.Columns(2).HeaderText = "Moeda"
                Cambi.DataGrid1.Columns(3).HeaderText = "De"
                Cambi.DataGrid1.Columns(4).HeaderText = "Até"
                Cambi.DataGrid1.Columns(5).HeaderText = "Taxa de câmbio utilizada"
                Cambi.DataGrid1.Columns(6).HeaderText = "Taxa de câmbio calculada"


            ' Same six positions as every other branch, so switching between any two codes
            ' rewrites each of columns 1 to 6.
            Case "FR"
                Cambi.DataGrid1.Columns(1).HeaderText = "Projet"
                Cambi.DataGrid1.Columns(2).HeaderText = "Monnaie"
                Cambi.DataGrid1.Columns(3).HeaderText = "De"
                Cambi.DataGrid1.Columns(4).HeaderText = "Jusqu"
                Cambi.DataGrid1.Columns(5).HeaderText = "Taux de change utilisé"
                Cambi.DataGrid1.Columns(6).HeaderText = "Taux de change calculé"


            ' Any unmatched code, including an empty one, lands here.
            Case Else
                Cambi.DataGrid1.Columns(1).HeaderText = "Progetto"
                Cambi.DataGrid1.Columns(2).HeaderText = "Valuta"
                ' Strings are assigned exactly as written, so the trailing space in this label
                ' becomes part of the displayed header.
                Cambi.DataGrid1.Columns(3).HeaderText = "Da "
                Cambi.DataGrid1.Columns(4).HeaderText = "Sino"
                Cambi.DataGrid1.Columns(5).HeaderText = "Tasso di cambio utilizzato"
                Cambi.DataGrid1.Columns(6).HeaderText = "Tasso calcolato"
        End Select

    End Sub

    ''' <summary>
    ''' Mirrors TraduciFormDataGrid_cambi line for line but targets CambiDiretti under its own IsLd
    ''' name, so either form can be relabelled without the other being checked.
    ''' </summary>
    Public Sub TraduciFormDataGrid_cambidiretti()
        On Error Resume Next
        ' Gated separately from the Cambi grid; a False result from IsLd("cambidiretti") exits
        ' without reading Id_LinguaClient.
        If Not IsLd("cambidiretti") Then Exit Sub

        'Chiamata qual'è la form in sè
        Select Case Id_LinguaClient
            ' Each branch sets the same six columns, 1 through 6, so the headers after a call
            ' depend only on the code matched, not on which language was shown before.
            Case "EN"
                CambiDiretti.DataGrid1.Columns(1).HeaderText = "Project"
                CambiDiretti.DataGrid1.Columns(2).HeaderText = "Currency"
                CambiDiretti.DataGrid1.Columns(3).HeaderText = "From"
                CambiDiretti.DataGrid1.Columns(4).HeaderText = "Until"
                CambiDiretti.DataGrid1.Columns(5).HeaderText = "Exchange rate used"
                CambiDiretti.DataGrid1.Columns(6).HeaderText = "Exchange rate calculated"

            Case "ES"
                CambiDiretti.DataGrid1.Columns(1).HeaderText = "Proyecto"
                CambiDiretti.DataGrid1.Columns(2).HeaderText = "Moneda"
                CambiDiretti.DataGrid1.Columns(3).HeaderText = "Desde"
                CambiDiretti.DataGrid1.Columns(4).HeaderText = "Hasta"
                CambiDiretti.DataGrid1.Columns(5).HeaderText = "Tipo de cambio utilizado"
                CambiDiretti.DataGrid1.Columns(6).HeaderText = "Cambio calculado"

            Case "PO"
                CambiDiretti.DataGrid1.Columns(1).HeaderText = "Projeto"
                CambiDiretti.DataGrid1.Columns(2).HeaderText = "Moeda"
                CambiDiretti.DataGrid1.Columns(3).HeaderText = "De"
                CambiDiretti.DataGrid1.Columns(4).HeaderText = "Até"
                CambiDiretti.DataGrid1.Columns(5).HeaderText = "Taxa de câmbio utilizada"
                CambiDiretti.DataGrid1.Columns(6).HeaderText = "Taxa de câmbio calculada"

            Case "FR"
                CambiDiretti.DataGrid1.Columns(1).HeaderText = "Projet"
                CambiDiretti.DataGrid1.Columns(2).HeaderText = "Monnaie"
                CambiDiretti.DataGrid1.Columns(3).HeaderText = "De"
                CambiDiretti.DataGrid1.Columns(4).HeaderText = "Jusqu"
                CambiDiretti.DataGrid1.Columns(5).HeaderText = "Taux de change utilisé"
                CambiDiretti.DataGrid1.Columns(6).HeaderText = "Taux de change calculé"

            ' Default labels, identical to the Cambi default branch including the trailing space
            ' in the column 3 text.
            Case Else
                CambiDiretti.DataGrid1.Columns(1).HeaderText = "Progetto"
                CambiDiretti.DataGrid1.Columns(2).HeaderText = "Valuta"
                CambiDiretti.DataGrid1.Columns(3).HeaderText = "Da "
                CambiDiretti.DataGrid1.Columns(4).HeaderText = "Sino"
                CambiDiretti.DataGrid1.Columns(5).HeaderText = "Tasso di cambio utilizzato"
                CambiDiretti.DataGrid1.Columns(6).HeaderText = "Tasso calcolato"
        End Select

    End Sub

End Module
